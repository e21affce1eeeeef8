' Host stand-in: command bars that find commands and toolbars by ProgID, the toolbar and dockable window
' frames, and the variant stream that carries an extension's settings in the document.
Imports ESRI.ArcGIS.ADF.BaseClasses

Public Class CommandBars
    Implements ICommandBars
    Private ReadOnly m_app As ArcMapApplication

    Public Sub New(ByVal pApp As ArcMapApplication)
        m_app = pApp
    End Sub

    ''' <summary>The command or toolbar whose ProgID the UID holds; Nothing when none is loaded.</summary>
    Public Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
        Dim sProgID As String = CStr(DirectCast(identifier, IUID).Value)
        Dim pBar As CommandBar = m_app.Toolbars.FirstOrDefault(Function(t) String.Equals(t.ProgID, sProgID, StringComparison.OrdinalIgnoreCase))
        If pBar IsNot Nothing Then Return pBar
        Dim pCommand As BaseCommand = m_app.Commands.FirstOrDefault(Function(c) String.Equals(ArcMapApplication.ProgID(c.GetType), sProgID, StringComparison.OrdinalIgnoreCase))
        If pCommand Is Nothing Then Return Nothing
        Return New CommandItem(pCommand)
    End Function
End Class

Public Class CommandItem
    Implements ICommandItem
    Private ReadOnly m_command As BaseCommand

    Public Sub New(ByVal pCommand As BaseCommand)
        m_command = pCommand
    End Sub

    Public Sub Execute() Implements ICommandItem.Execute
        m_command.OnClick()
    End Sub
End Class

''' <summary>A toolbar shown as a strip in the main window, hidden until it is docked.</summary>
Public Class CommandBar
    Implements ICommandBar, ICommandItem
    Public ReadOnly Property ProgID As String
    Public ReadOnly Property Strip As New ToolStrip With {.Visible = False}
    ''' <summary>The ProgIDs of the toolbar's commands.</summary>
    Public ReadOnly Property Items As IList(Of String)

    Public Sub New(ByVal sProgID As String, ByVal pToolbar As BaseToolbar, ByVal pApp As ArcMapApplication)
        ProgID = sProgID
        Items = pToolbar.Items
        Strip.Items.Add(New ToolStripLabel(pToolbar.Caption))
        For Each sCommand As String In pToolbar.Items
            Strip.Items.Add(sCommand.Substring(sCommand.IndexOf(".") + 1), Nothing, Sub() pApp.MxDocument.CommandBars.Find(New UID With {.Value = sCommand}).Execute())
        Next
    End Sub

    Public Sub Execute() Implements ICommandItem.Execute
    End Sub

    Public Function IsVisible() As Boolean Implements ICommandBar.IsVisible
        Return Strip.Visible
    End Function

    Public Sub Dock(ByVal dockFlags As esriDockFlags, Optional ByVal referenceBar As Object = Nothing) Implements ICommandBar.Dock
        If dockFlags = esriDockFlags.esriDockShow Then Strip.Visible = True
    End Sub
End Class

''' <summary>A dockable window: a captioned panel at the main window's right holding the window's control.</summary>
Public Class DockableWindow
    Implements IDockableWindow
    Public ReadOnly Property ID As Guid
    Public ReadOnly Property Definition As IDockableWindowDef
    Public ReadOnly Property Frame As New Panel With {.Dock = DockStyle.Right, .Width = 280, .Visible = False}
    Private m_shown As Boolean

    Public Sub New(ByVal gID As Guid, ByVal pDef As IDockableWindowDef, ByVal pForm As MainForm)
        ID = gID
        Definition = pDef
        Dim pControl As Control = DirectCast(pDef.UserData, Control)
        pControl.Dock = DockStyle.Fill
        Dim pCaption As New Label With {.Text = pDef.Caption, .Dock = DockStyle.Top, .Height = 20, .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText}
        Dim pClose As New Button With {.Text = "x", .Dock = DockStyle.Right, .Width = 20, .FlatStyle = FlatStyle.Flat}
        AddHandler pClose.Click, Sub() Show(False)
        pCaption.Controls.Add(pClose)
        Frame.Controls.Add(pControl)
        Frame.Controls.Add(pCaption)
        pForm.AddDockableWindow(Me)
    End Sub

    ''' <summary>Shown by Show(True) until Show(False), whether or not the main window is on screen.</summary>
    Public Function IsVisible() As Boolean Implements IDockableWindow.IsVisible
        Return m_shown
    End Function

    Public Sub Show(ByVal Show As Boolean) Implements IDockableWindow.Show
        m_shown = Show
        Frame.Visible = Show
    End Sub
End Class

''' <summary>The values an extension writes, read back in the same order.</summary>
Public Class VariantStream
    Implements IVariantStream
    Public ReadOnly Property Values As New List(Of Object)
    Private m_next As Integer

    Public Function Read() As Object Implements IVariantStream.Read
        m_next += 1
        Return Values(m_next - 1)
    End Function

    Public Sub Write(ByVal value As Object) Implements IVariantStream.Write
        Values.Add(value)
    End Sub
End Class
