' Host stand-in: the main window. File New/Open/Save/Save As, Editor Start/Stop Editing, a toolbar of
' the add-ins' commands, the layout view (the active page layout's elements and what the screen display
' drew), the dockable windows at the right and the status bar (IStatusBar).
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor

Public Class MainForm
    Inherits Form
    Implements IStatusBar

    Private ReadOnly m_app As ArcMapApplication
    Private ReadOnly m_commandStrip As New ToolStrip
    Private ReadOnly m_status As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Public ReadOnly Property View As New LayoutView

    Public Sub New(ByVal pApp As ArcMapApplication)
        m_app = pApp
        Text = "ArcMap"
        Size = New Size(1000, 700)
        Dim pMenu As New MenuStrip
        Dim pFile As New ToolStripMenuItem("&File")
        pFile.DropDownItems.Add("&New", Nothing, Sub() m_app.NewDocument())
        pFile.DropDownItems.Add("&Open...", Nothing, AddressOf OnOpen)
        pFile.DropDownItems.Add("&Save", Nothing, Sub() If m_app.MxDocument.Path = "" Then OnSaveAs() Else m_app.SaveDocument(m_app.MxDocument.Path))
        pFile.DropDownItems.Add("Save &As...", Nothing, Sub() OnSaveAs())
        pFile.DropDownItems.Add("E&xit", Nothing, Sub() Close())
        Dim pEditor As New ToolStripMenuItem("&Editor")
        pEditor.DropDownItems.Add("&Start Editing", Nothing, Sub() Editor.StartEditing())
        pEditor.DropDownItems.Add("S&top Editing", Nothing, Sub() Editor.StopEditing(True))
        pMenu.Items.AddRange(New ToolStripItem() {pFile, pEditor})
        Dim pStatus As New StatusStrip
        pStatus.Items.Add(m_status)
        View.Dock = DockStyle.Fill
        Controls.Add(View)
        Controls.Add(m_commandStrip)
        Controls.Add(pMenu)
        Controls.Add(pStatus)
        MainMenuStrip = pMenu
        AddHandler m_app.MxDocument.PageLayoutReplaced, Sub() View.ShowLayout(m_app.MxDocument.PageLayout)
        AddHandler Application.Idle, AddressOf UpdateCommands
    End Sub

    Private ReadOnly Property Editor As IEditor
        Get
            Return DirectCast(m_app.FindExtensionByCLSID(New UID With {.Value = "esriEditor.Editor"}), IEditor)
        End Get
    End Property

    Private Sub OnOpen()
        Using pDialog As New OpenFileDialog With {.Filter = "ArcMap Documents (*.mxd;*.mxt)|*.mxd;*.mxt|All files|*.*"}
            If pDialog.ShowDialog(Me) = DialogResult.OK Then m_app.OpenDocument(pDialog.FileName)
        End Using
    End Sub

    Private Sub OnSaveAs()
        Using pDialog As New SaveFileDialog With {.Filter = "ArcMap Document (*.mxd)|*.mxd|ArcMap Template (*.mxt)|*.mxt"}
            If pDialog.ShowDialog(Me) = DialogResult.OK Then m_app.SaveDocument(pDialog.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' One button a command that no toolbar holds, with its caption and bitmap; the toolbars the add-ins
    ''' define below.
    ''' </summary>
    Public Sub AddCommands()
        ' Each command that no toolbar lists gets a button on the window's own command strip.
        ' ArcMap adds no such button by itself; a command that is on no toolbar stays off the
        ' screen until the user places it through Customize.
        For Each pCommand As BaseCommand In m_app.Commands.Where(Function(c) Not m_app.Toolbars.Any(Function(t) t.Items.Contains(ArcMapApplication.ProgID(c.GetType))))
            Dim pButton As New ToolStripButton(pCommand.Caption, pCommand.Bitmap, Sub() pCommand.OnClick()) With {.Tag = pCommand, .ToolTipText = pCommand.Tooltip, .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText}
            m_commandStrip.Items.Add(pButton)
        Next
        For Each pBar As CommandBar In m_app.Toolbars
            Controls.Add(pBar.Strip)
            pBar.Strip.BringToFront()
            View.BringToFront()
        Next
    End Sub

    Public Sub AddDockableWindow(ByVal pWindow As DockableWindow)
        Controls.Add(pWindow.Frame)
        View.BringToFront()
    End Sub

    Private Sub UpdateCommands(ByVal sender As Object, ByVal e As EventArgs)
        For Each pButton As ToolStripButton In m_commandStrip.Items
            Dim pCommand As BaseCommand = DirectCast(pButton.Tag, BaseCommand)
            pButton.Checked = pCommand.Checked
            pButton.Enabled = pCommand.Enabled
        Next
        Text = "ArcMap - " & If(m_app.MxDocument.Path = "", "Untitled", IO.Path.GetFileName(m_app.MxDocument.Path))
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        RemoveHandler Application.Idle, AddressOf UpdateCommands
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>
    ''' The pane argument is ignored, so every pane reads and writes the same single label. ArcMap's
    ''' status bar keeps a separate message for each pane.
    ''' </summary>
    Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
        Get
            Return m_status.Text
        End Get
        Set(ByVal value As String)
            m_status.Text = value
        End Set
    End Property
End Class

''' <summary>
''' Draws the page, each element's bounds with its name, kind and roles, and over them what the screen
''' display drew since the last refresh.
''' </summary>
Public Class LayoutView
    Inherits Control
    Private m_layout As PageLayout

    Public Sub New()
        DoubleBuffered = True
        BackColor = Color.Gray
    End Sub

    Public Sub ShowLayout(ByVal pLayout As IPageLayout)
        If m_layout IsNot Nothing Then RemoveHandler m_layout.Refreshed, AddressOf OnRefreshed
        m_layout = DirectCast(pLayout, PageLayout)
        DirectCast(m_layout.ScreenDisplay, ScreenDisplay).View = Me
        AddHandler m_layout.Refreshed, AddressOf OnRefreshed
        Invalidate()
    End Sub

    Private Sub OnRefreshed(ByVal sender As Object, ByVal e As EventArgs)
        Invalidate()
    End Sub

    Private Function PageScale() As Single
        Return CSng(Math.Min((Width - 20) / m_layout.Width, (Height - 20) / m_layout.Height))
    End Function

    Private Function ToScreen(ByVal X As Double, ByVal Y As Double) As PointF
        Return New PointF(CSng(10 + X * PageScale()), CSng(10 + (m_layout.Height - Y) * PageScale()))
    End Function

    Private Function ToScreen(ByVal pEnv As ESRI.ArcGIS.Geometry.IEnvelope) As RectangleF
        Dim pTopLeft As PointF = ToScreen(pEnv.XMin, pEnv.YMax)
        Return New RectangleF(pTopLeft, New SizeF(CSng(pEnv.Width * PageScale()), CSng(pEnv.Height * PageScale())))
    End Function

    Private Function Describe(ByVal pElement As IElement) As String
        Dim pProperties As IElementProperties = DirectCast(pElement, IElementProperties)
        Dim sText As String = pProperties.Name & " (" & pElement.GetType.Name & ")"
        Dim pRoles As IPropertySet = TryCast(pProperties.CustomProperty, IPropertySet)
        If pRoles IsNot Nothing AndAlso pRoles.Count > 0 Then
            Dim pNames As Object = Nothing, pValues As Object = Nothing
            pRoles.GetAllProperties(pNames, pValues)
            sText &= vbNewLine & String.Join(", ", DirectCast(pNames, String()))
        End If
        Return sText
    End Function

    Private Sub DrawElement(ByVal g As Graphics, ByVal pElement As IElement)
        Dim pRect As RectangleF = ToScreen(pElement.Geometry)
        g.DrawRectangle(Pens.DimGray, pRect.X, pRect.Y, pRect.Width, pRect.Height)
        ' Each element is drawn as its outline and a description of its name, type and roles. A
        ' text element's text and a map frame's map are not drawn, whereas ArcMap renders both.
        g.DrawString(Describe(pElement), Font, Brushes.Black, pRect)
        If TypeOf pElement Is IGroupElement Then
            Dim pGroup As IGroupElement = DirectCast(pElement, IGroupElement)
            For i As Integer = 0 To pGroup.ElementCount - 1
                DrawElement(g, pGroup.Element(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Any color that is not an IRgbColor is drawn black here, whereas ArcMap converts any IColor
    ''' to its RGB value.
    ''' </summary>
    Private Shared Function ColorOf(ByVal pColor As IColor) As Color
        Dim pRgb As IRgbColor = TryCast(pColor, IRgbColor)
        If pRgb Is Nothing Then Return Color.Black
        Return Color.FromArgb(pRgb.Red, pRgb.Green, pRgb.Blue)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If m_layout Is Nothing Then Exit Sub
        e.Graphics.FillRectangle(Brushes.White, ToScreen(m_layout.Extent))
        For Each pElement As IElement In m_layout.Elements
            DrawElement(e.Graphics, pElement)
        Next
        For Each pShape As DrawnShape In DirectCast(m_layout.ScreenDisplay, ScreenDisplay).Drawn
            Dim pPoints As ESRI.ArcGIS.Geometry.IPointCollection = DirectCast(pShape.Geometry, ESRI.ArcGIS.Geometry.IPointCollection)
            Dim pScreen As PointF() = Enumerable.Range(0, pPoints.PointCount).Select(Function(i) ToScreen(pPoints.Point(i).X, pPoints.Point(i).Y)).ToArray()
            ' Only simple fill symbols and simple line symbols are drawn here, and a shape with
            ' any other symbol is skipped. ArcMap draws every symbol type.
            If TypeOf pShape.Symbol Is ISimpleFillSymbol Then
                Dim pFill As ISimpleFillSymbol = DirectCast(pShape.Symbol, ISimpleFillSymbol)
                If pFill.Style = esriSimpleFillStyle.esriSFSSolid Then e.Graphics.FillPolygon(New SolidBrush(ColorOf(pFill.Color)), pScreen)
                e.Graphics.DrawPolygon(New Pen(ColorOf(pFill.Outline.Color), CSng(pFill.Outline.Width)), pScreen)
            ElseIf TypeOf pShape.Symbol Is ISimpleLineSymbol Then
                Dim pLine As ISimpleLineSymbol = DirectCast(pShape.Symbol, ISimpleLineSymbol)
                e.Graphics.DrawLines(New Pen(ColorOf(pLine.Color), CSng(pLine.Width)), pScreen)
            End If
        Next
    End Sub
End Class
