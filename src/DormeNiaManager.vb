' Gives COM automation clients access to the Layouts window and the TOC globals under the
' DormeNia.DormeNiaManager ProgId. Each property and method forwards directly to g_pfrmTOCTab or
' to a General_Functions global. The class keeps no copy of these values, so every call reflects
' the window's state at that moment.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
<ComClass(DormeNiaManager.ClassId, DormeNiaManager.InterfaceId, DormeNiaManager.EventsId), ProgId("DormeNia.DormeNiaManager")> Public Class DormeNiaManager
    ''' <summary>
    ''' Fixed GUIDs for the COM class, interface and events; changing them breaks clients registered
    ''' against the old values.
    ''' </summary>
    Public Const ClassId As String = "3F559D7C-89C5-4DAB-8E2D-53B4BB280221"
	Public Const InterfaceId As String = "9B1DC919-1CE8-4D46-A174-21B6ACC80D3F"
	Public Const EventsId As String = "9A1169BF-C48F-4D69-AA58-D1E1C4FD508F"
	
	'local variable(s) to hold property value(s)
	Private m_application As ESRI.ArcGIS.Framework.IApplication

	''' <summary>
	''' Both registration hooks are empty, so registering the class adds only the default COM
	''' entries.
	''' </summary>
	<ComVisible(False), ComRegisterFunction()> _
	Public Shared Sub RegisterFunction(ByVal registerType As Type)
	End Sub

	<ComVisible(False), ComUnregisterFunction()> _
	Public Shared Sub UnregisterFunction(ByVal registerType As Type)
	End Sub

	Public Sub New()
		MyBase.New()
	End Sub

    ''' <summary>
    ''' The key is read from the shared global, while the other Active and Current properties ask
    ''' the window.
    ''' </summary>
    Public ReadOnly Property ActiveKey() As Object
		Get
            ActiveKey = General_Functions.g_pActiveNodeKey
		End Get
	End Property
	
	Public ReadOnly Property ActiveName() As Object
		Get
            ActiveName = g_pfrmTOCTab.ActiveNodeName
		End Get
	End Property
	
	Public ReadOnly Property ActiveType() As Object
		Get
            ActiveType = g_pfrmTOCTab.ActiveNodeType
		End Get
	End Property
	Public ReadOnly Property CurrentKey() As Object
		Get
            CurrentKey = g_pfrmTOCTab.CurrentNodeKey
		End Get
	End Property
	
	Public ReadOnly Property CurrentName() As Object
		Get
            CurrentName = g_pfrmTOCTab.CurrentNodeName
		End Get
	End Property
	
	Public ReadOnly Property CurrentType() As Object
		Get
            CurrentType = g_pfrmTOCTab.CurrentNodeType
		End Get
	End Property
	Public ReadOnly Property TreeNodes() As System.Windows.Forms.TreeNodeCollection
		Get
            TreeNodes = g_pfrmTOCTab.tvwLayouts.Nodes

		End Get
	End Property
	
	Public ReadOnly Property SeriesPagesDisplayed() As Boolean
		Get
            SeriesPagesDisplayed = General_Functions.g_bListPages
		End Get
	End Property
	
	Public ReadOnly Property MaxSeriesPagesDisplayed() As Integer
		Get
            MaxSeriesPagesDisplayed = General_Functions.g_lListPagesMaximum
		End Get
	End Property
	
	Public Sub Activate()
		g_pfrmTOCTab.Activate()
	End Sub
	
	Public Sub Refresh()
        g_pfrmTOCTab.RefreshTOC()
	End Sub
	
    Public Sub SetCurrent(ByRef Key As String)
        g_pfrmTOCTab.SetCurrent(Key)
    End Sub
	
	''' <summary>
	''' Setting the flag alone does not change the displayed tree, so the TOC is rebuilt right
	''' after.
	''' </summary>
	Public Sub DisplaySeriesPages(ByRef DisplayPages As Boolean)
        General_Functions.g_bListPages = DisplayPages
        g_pfrmTOCTab.RefreshTOC()
		
	End Sub
	
	''' <summary>
	''' Unlike DisplaySeriesPages, this does no refresh, so the displayed tree is not rebuilt by
	''' this call.
	''' </summary>
	Public Sub SetMaxSeriesPagesDisplayed(ByRef MaxPages As Integer)
        General_Functions.g_lListPagesMaximum = MaxPages
	End Sub
End Class
