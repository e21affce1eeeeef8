' An ArcMap command that toggles a dockable window identified by a fixed GUID. COM registration
' adds it to the MxCommands category. OnCreate casts the hook to IApplication and looks up the
' window once; the stored enabled flag is true only when the lookup succeeds. OnClick hides a
' visible window, or shows it and refreshes a new DormeNiaManager. Checked reports the window's
' current visibility.
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Diagnostics

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass(TOCWindowCommand.ClassId, TOCWindowCommand.InterfaceId, TOCWindowCommand.EventsId), _
ProgId("DormeNia.TOCCommand")> _
Public NotInheritable Class TOCWindowCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "FA17568C-8029-42AD-B1F3-4F0E6DEEFB21" 'CLSID for the class itself

    Public Const InterfaceId As String = "58DCDB3D-1827-4034-ACC7-D68421DCAAD5" 'The interface ID
    Public Const EventsId As String = "745773BA-3F6E-4EF7-95EE-3323DA461C75" 'The event interface ID
#End Region

#Region "Class Members"
    Private m_application As IApplication
    ''' <summary>
    ''' This is filled once by SetupDockableWindow; it stays Nothing when there is no application or
    ''' no window is found.
    ''' </summary>
    Public m_dockableWindow As IDockableWindow
    ''' <summary>
    ''' The braced GUID string becomes the UID value used to find the window.
    ''' </summary>
    Const DockableWindowGuid As String = "{F5B05993-4898-461E-BD8C-DC3A3B13E47C}"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are literal in String.Format, so a type GUID g yields
        ' HKEY_CLASSES_ROOT\CLSID\{g}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.m_category = "SelriNex Tools"
        MyBase.m_caption = "Layouts Table of Contents..."
        MyBase.m_message = "Show SelriNex Layouts Table of Contents"
        MyBase.m_toolTip = "SelriNex Layouts Table of Contents"
        MyBase.m_name = "SelriNex_LayoutsTOC"
        Try
            Dim bitmapResourceName As String = "TOCWindowCommand.bmp"
            ' This loads an embedded resource scoped to this type's namespace. On failure the
            ' error is only traced and the command keeps no bitmap.
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            ' CType throws if the hook is not an IApplication.
            m_application = CType(hook, IApplication)
        End If
        If Not m_application Is Nothing Then
            SetupDockableWindow()
            ' The enabled flag is true only when the window lookup returned a window.
            m_enabled = Not m_dockableWindow Is Nothing
        Else
            m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()
        If m_dockableWindow Is Nothing Then Exit Sub
        If m_dockableWindow.IsVisible Then
            ' Show(False) hides the window.
            m_dockableWindow.Show(False)
        Else
            m_dockableWindow.Show(True)
            Dim oTOCManager As New DormeNia.DormeNiaManager
            ' The refresh happens only when the window is being shown, not when it is hidden.
            oTOCManager.Refresh()
        End If
        ' This is read after the toggle, so it records the resulting visibility.
        m_checked = m_dockableWindow.IsVisible
    End Sub


    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            ' AndAlso short-circuits, so with no window this returns False instead of calling
            ' IsVisible on Nothing.
            Return Not m_dockableWindow Is Nothing AndAlso m_dockableWindow.IsVisible
        End Get
    End Property

    Private Sub SetupDockableWindow()
        ' The lookup runs only while no window is held, so later calls reuse the first result.
        If m_dockableWindow Is Nothing Then
            Dim windowMgr As IDockableWindowManager = CType(m_application, IDockableWindowManager)
            If windowMgr IsNot Nothing Then
                Dim id As UID = New UIDClass
                id.Value = DockableWindowGuid
                m_dockableWindow = windowMgr.GetDockableWindow(id)
            End If
        End If
    End Sub
End Class
