' Stand-in for the host's ADF libraries (ESRI.ArcGIS.ADF.BaseClasses and ESRI.ArcGIS.ADF.CATIDs): the
' command and toolbar base classes that the host stand-in reads, and the component categories that
' registration writes to the registry (Mono's own). The category GUIDs are this stand-in's own.
Imports System.Collections.Generic

Namespace ESRI.ArcGIS.ADF.BaseClasses

    ''' <summary>A command: the host reads its caption, bitmap, enabled and checked state and calls OnClick.</summary>
    Public MustInherit Class BaseCommand
        Protected m_category As String = ""
        Protected m_caption As String = ""
        Protected m_message As String = ""
        Protected m_toolTip As String = ""
        Protected m_name As String = ""
        Protected m_bitmap As System.Drawing.Bitmap
        Protected m_enabled As Boolean = True
        Protected m_checked As Boolean

        Public ReadOnly Property Caption() As String
            Get
                Return m_caption
            End Get
        End Property

        Public ReadOnly Property Tooltip() As String
            Get
                Return m_toolTip
            End Get
        End Property

        Public ReadOnly Property Bitmap() As System.Drawing.Bitmap
            Get
                Return m_bitmap
            End Get
        End Property

        Public Overridable ReadOnly Property Enabled() As Boolean
            Get
                Return m_enabled
            End Get
        End Property

        Public Overridable ReadOnly Property Checked() As Boolean
            Get
                Return m_checked
            End Get
        End Property

        Public MustOverride Sub OnCreate(ByVal hook As Object)

        Public Overridable Sub OnClick()
        End Sub
    End Class

    ''' <summary>A toolbar: its caption and the ProgIDs of its commands, in order.</summary>
    Public MustInherit Class BaseToolbar
        Protected m_caption As String = ""
        Protected ReadOnly m_items As New List(Of String)

        Public ReadOnly Property Caption() As String
            Get
                Return m_caption
            End Get
        End Property

        Public ReadOnly Property Items() As IList(Of String)
            Get
                Return m_items
            End Get
        End Property

        Protected Sub AddItem(ByVal progID As String)
            m_items.Add(progID)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs

    ''' <summary>
    ''' A component category: writes a class's membership under its CLSID key, e.g.
    ''' HKEY_CLASSES_ROOT\CLSID\{class}\Implemented Categories\{category}, and removes it again.
    ''' </summary>
    Public Class ComponentCategory
        Public ReadOnly Property ID As String

        Public Sub New(ByVal categoryID As String)
            ID = categoryID
        End Sub

        Public Sub Register(ByVal regKey As String)
            Microsoft.Win32.Registry.SetValue(regKey & "\Implemented Categories\{" & ID & "}", "", "")
        End Sub

        Public Sub Unregister(ByVal regKey As String)
            Dim sSubKey As String = regKey.Substring(regKey.IndexOf("\") + 1) & "\Implemented Categories\{" & ID & "}"
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKey(sSubKey, False)
        End Sub
    End Class

    ''' <summary>The categories the add-in's classes register in.</summary>
    Public Module Categories
        Public ReadOnly MxExtension As New ComponentCategory("F392533F-1C67-41E4-B0F8-4292DF100507")
        Public ReadOnly MxCommands As New ComponentCategory("B7A1B1FE-61F2-4D63-9E2C-CE6C77F76D98")
        Public ReadOnly MxDockableWindows As New ComponentCategory("D0C56BB1-432F-4476-9894-F2E60009548D")
        Public ReadOnly GxDockableWindows As New ComponentCategory("57353FD2-B3A3-4690-BAC0-C2D8BD393BB0")
        Public ReadOnly SxDockableWindows As New ComponentCategory("2857DEB0-3D60-4E3A-86D1-2818EF15FF22")
        Public ReadOnly GMxDockableWindows As New ComponentCategory("8FC55D02-611A-4F5A-A55F-7F882DBCA781")
    End Module

End Namespace
