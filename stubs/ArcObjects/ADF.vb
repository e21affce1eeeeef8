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
    ''' Writes a class's membership of a component category under its CLSID key, e.g.
    ''' HKEY_CLASSES_ROOT\CLSID\{class}\Implemented Categories\{category}, and removes it again.
    ''' </summary>
    Public MustInherit Class ComponentCategory
        Protected Shared Sub Register(ByVal regKey As String, ByVal categoryID As String)
            Microsoft.Win32.Registry.SetValue(regKey & "\Implemented Categories\{" & categoryID & "}", "", "")
        End Sub

        Protected Shared Sub Unregister(ByVal regKey As String, ByVal categoryID As String)
            Dim sSubKey As String = regKey.Substring(regKey.IndexOf("\") + 1) & "\Implemented Categories\{" & categoryID & "}"
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKey(sSubKey, False)
        End Sub
    End Class

    Public NotInheritable Class MxExtension
        Inherits ComponentCategory
        Public Const ID As String = "F392533F-1C67-41E4-B0F8-4292DF100507"
        Public Overloads Shared Sub Register(ByVal regKey As String)
            Register(regKey, ID)
        End Sub
        Public Overloads Shared Sub Unregister(ByVal regKey As String)
            Unregister(regKey, ID)
        End Sub
    End Class

    Public NotInheritable Class MxCommands
        Inherits ComponentCategory
        Public Const ID As String = "B7A1B1FE-61F2-4D63-9E2C-CE6C77F76D98"
        Public Overloads Shared Sub Register(ByVal regKey As String)
            Register(regKey, ID)
        End Sub
        Public Overloads Shared Sub Unregister(ByVal regKey As String)
            Unregister(regKey, ID)
        End Sub
    End Class

    Public NotInheritable Class MxDockableWindows
        Inherits ComponentCategory
        Public Const ID As String = "D0C56BB1-432F-4476-9894-F2E60009548D"
        Public Overloads Shared Sub Register(ByVal regKey As String)
            Register(regKey, ID)
        End Sub
        Public Overloads Shared Sub Unregister(ByVal regKey As String)
            Unregister(regKey, ID)
        End Sub
    End Class

    Public NotInheritable Class GxDockableWindows
        Inherits ComponentCategory
        Public Const ID As String = "57353FD2-B3A3-4690-BAC0-C2D8BD393BB0"
        Public Overloads Shared Sub Register(ByVal regKey As String)
            Register(regKey, ID)
        End Sub
        Public Overloads Shared Sub Unregister(ByVal regKey As String)
            Unregister(regKey, ID)
        End Sub
    End Class

    Public NotInheritable Class SxDockableWindows
        Inherits ComponentCategory
        Public Const ID As String = "2857DEB0-3D60-4E3A-86D1-2818EF15FF22"
        Public Overloads Shared Sub Register(ByVal regKey As String)
            Register(regKey, ID)
        End Sub
        Public Overloads Shared Sub Unregister(ByVal regKey As String)
            Unregister(regKey, ID)
        End Sub
    End Class

    Public NotInheritable Class GMxDockableWindows
        Inherits ComponentCategory
        Public Const ID As String = "8FC55D02-611A-4F5A-A55F-7F882DBCA781"
        Public Overloads Shared Sub Register(ByVal regKey As String)
            Register(regKey, ID)
        End Sub
        Public Overloads Shared Sub Unregister(ByVal regKey As String)
            Unregister(regKey, ID)
        End Sub
    End Class

End Namespace
