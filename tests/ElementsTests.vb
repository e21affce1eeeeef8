Imports System.Reflection
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

''' <summary>The SelriNex elements panel and the layouts tools run from the Layouts window's toolbar.</summary>
Public Class ElementsTests

    ''' <summary>A started host with example/Atlas.mxd open, its main window and the Layouts window shown.</summary>
    Private Shared Function OpenAtlas() As ArcMapApplication
        Dim pApp As ArcMapApplication = StartHost()
        Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up one folder at a time from the test output folder until a parent holds
        ' example/Atlas.mxd, so some ancestor of the base directory must contain that file. The
        ' trailing separator is trimmed first because GetDirectoryName of a path ending in a
        ' separator returns that same folder, not its parent.
        Do Until IO.File.Exists(IO.Path.Combine(sDir, "example", "Atlas.mxd"))
            sDir = IO.Path.GetDirectoryName(sDir.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        pApp.OpenDocument(IO.Path.Combine(sDir, "example", "Atlas.mxd"))
        pApp.MainForm.Show()
        ' The main form is shown before the command runs, and Single requires exactly one command
        ' of this type to be registered with the host.
        pApp.Commands.OfType(Of TOCWindowCommand)().Single().OnClick()
        Return pApp
    End Function

    ''' <summary>The host of OpenAtlas with the SelriNex panel shown.</summary>
    Private Shared Function AtlasPanel(ByRef pWindow As TOCWindow) As ArcMapApplication
        Dim pApp As ArcMapApplication = OpenAtlas()
        ' The window goes back through the ByRef parameter so callers get both the host and the
        ' window from one call.
        pWindow = Window(pApp)
        ' The toolbar button toggles the panel, so this first click shows it and fills the grid. A
        ' second click hides it again, as the first test checks.
        pWindow.tsbtnSelriNexElements.PerformClick()
        Return pApp
    End Function

    ''' <summary>The panel's rows as "name: roles".</summary>
    Private Shared Function Rows(ByVal pWindow As TOCWindow) As String()
        ' Column 0 holds the element name and column 1 the roles. For example, the first Atlas row
        ' reads "Atlas Map: Map Series Frame, Anchor".
        Return pWindow.DataGridElementList.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & ": " & CStr(r.Cells(1).Value)).ToArray()
    End Function

    Private Shared Sub SelectRows(ByVal pWindow As TOCWindow, ParamArray iRows As Integer())
        ' Clearing first means only the listed indices end up selected. With no indices the grid
        ' has no selection, which the button-state test relies on.
        pWindow.DataGridElementList.ClearSelection()
        For Each i As Integer In iRows
            pWindow.DataGridElementList.Rows(i).Selected = True
        Next
    End Sub

    ''' <summary>Calls a private handler of the window, as its control's event would.</summary>
    Private Shared Sub Handler(ByVal pWindow As TOCWindow, ByVal sName As String)
        ' The buttons are disabled for a wrong selection, and PerformClick does nothing on a
        ' disabled button. So the private click handler is looked up by name and invoked with a
        ' Nothing sender and EventArgs.Empty. A misspelt name makes GetMethod return Nothing, and
        ' Invoke then throws.
        pWindow.GetType.GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pWindow, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>An element with a name, bounds and the roles.</summary>
    Private Shared Function Make(ByVal pElement As Element, ByVal sName As String, ParamArray sRoles As String()) As Element
        pElement.Name = sName
        ' Setting coordinates gives the element bounds of (1, 1) to (2, 2).
        pElement.Geometry.PutCoords(1, 1, 2, 2)
        ' Each role is stored only as a key of the custom property set, with an empty value. An
        ' element made with no roles still gets an empty set.
        Dim pRoles As New PropertySet
        For Each sRole As String In sRoles
            pRoles.SetProperty(sRole, "")
        Next
        pElement.CustomProperty = pRoles
        Return pElement
    End Function

    <Fact>
    Public Sub PanelListsTheRoleElementsAndEmptiesWhenHidden()
        Dim pWindow As TOCWindow = Nothing
        AtlasPanel(pWindow)
        ' Every role-bearing element of the document gets one row, in this order, and several
        ' roles are joined with ", ".
        Assert.Equal({"Atlas Map: Map Series Frame, Anchor", "Overview: Series Locator Frame", "Sheet Title: Geo-Text", "Unnamed Element: Series Text", "Page Index: Page Index"}, Rows(pWindow))
        ' The same button hides the panel, and hiding empties the grid rather than leaving stale
        ' rows.
        pWindow.tsbtnSelriNexElements.PerformClick()
        Assert.False(pWindow.PanelSelriNexElements.Visible)
        Assert.Empty(Rows(pWindow))
    End Sub

    <Fact>
    Public Sub RoleTextJoinsRolesListsLoneAnchorsAndGroupsInTheirOwnPasses()
        Dim pApp As ArcMapApplication = OpenAtlas()
        Dim pWindow As TOCWindow = Window(pApp)
        Dim pLayout As New PageLayout
        ' The Keys group carries no role itself. Only its child map frame Key has one, so the
        ' panel must look inside groups.
        Dim pKeyed As GroupElement = Make(New GroupElement, "Keys")
        pKeyed.AddElement(Make(New MapFrame, "Key", "SeriesKey"))
        For Each pElement As Element In {Make(New GroupElement, "Detail", "DetailFrame"), Make(New GroupElement, "Legend", "DynamicLegend"), Make(New GroupElement, "Pages", "PageIndex"),
                                         Make(New GroupElement, "Index", "SeriesIndex", "Anchor"), Make(New GroupElement, "Pinned", "Anchor"), pKeyed,
                                         Make(New MapFrame, "Theme", "ThematicSeries", "Anchor"), Make(New MapFrame, "Series", "SeriesLocator", "MapSeries"),
                                         Make(New TextElement, "Caption", "SeriesText", "GeoText"), Make(New TextElement, "Pin", "Anchor"), Make(New TextElement, "Plain")}
            pLayout.AddElement(pElement, 0)
        Next
        ' The document's page layout is replaced before the panel is shown, so the panel reads
        ' this layout and not the one from Atlas.mxd.
        pApp.MxDocument.PageLayout = pLayout
        pWindow.tsbtnSelriNexElements.PerformClick()
        ' Plain and the Keys group have no roles and get no row. The expected order is the
        ' anchor-only group Pinned, then the grouped child Key, then the frames and texts in the
        ' order they were added, then the remaining groups Index, Pages, Legend and Detail in
        ' reverse order of adding.
        Assert.Equal({"Pinned: Anchor", "Key: Series Key Frame", "Theme: Thematic Series Frame, Anchor", "Series: Map Series Frame", "Caption: Series Text, Geo-Text", "Pin: Anchor",
                      "Index: Series Index, Anchor", "Pages: Page Index", "Legend: Dynamic Legend", "Detail: Detail Frame"}, Rows(pWindow))

        ' A group's child row stands for the child: deleting it removes the child's role.
        SelectRows(pWindow, 1)
        ' Row 1 is the Key child, and Yes confirms the delete.
        Answer(DialogResult.Yes, Sub() pWindow.ButtonDeletePropertiess.PerformClick())
        Assert.DoesNotContain("Key: Series Key Frame", Rows(pWindow))
    End Sub

    <Fact>
    Public Sub EditPropertiesOpensTheSheetWithAPageARole()
        Dim pWindow As TOCWindow = Nothing
        AtlasPanel(pWindow)
        Dim pTabs As String() = Nothing
        SelectRows(pWindow, 0)
        ' The callback reads the tab captions of the properties sheet, then cancels it so nothing
        ' is changed. WhenDialogs returns the titles of the dialogs it saw.
        Dim pTitles As List(Of String) = WhenDialogs(Sub(pForm)
                                                         pTabs = pForm.Controls.OfType(Of TabControl)().Single().TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray()
                                                         pForm.DialogResult = DialogResult.Cancel
                                                     End Sub, Sub() pWindow.ButtonEditProperties.PerformClick())
        Assert.Equal({"SelriNex Properties (Atlas Map)"}, pTitles)
        ' Row 0 has the roles Map Series Frame and Anchor, and the sheet shows one page per role
        ' in the same order.
        Assert.Equal({"MapSeriesPropertyPage", "AnchorPropertyPage"}, pTabs)
    End Sub

    <Fact>
    Public Sub FlashDrawsTheBoundsAndCrossHairThenErasesThem()
        Dim pWindow As TOCWindow = Nothing
        Dim pApp As ArcMapApplication = AtlasPanel(pWindow)
        Dim pWriter As New IO.StringWriter
        ' Drawing calls are checked through Trace output. A listener on a StringWriter captures
        ' every line written while the click runs.
        Dim pListener As New TextWriterTraceListener(pWriter)
        Trace.Listeners.Add(pListener)
        Try
            SelectRows(pWindow, 1)
            pWindow.ButtonFlash.PerformClick()
        Finally
            ' The listener is removed in Finally, so a failing click does not leave it attached
            ' for later tests.
            Trace.Listeners.Remove(pListener)
        End Try
        ' Row 1 is Overview, and its bounds run from (5.5, 0.3) to (8, 1.8). The cross-hair passes
        ' through their centre: x = (5.5 + 8) / 2 = 6.75 and y = (0.3 + 1.8) / 2 = 1.05. Each line
        ' spans the full 0–8.5 by 0–11 extent seen in the trace.
        Assert.Equal({"ScreenDisplay: Polygon (5.5, 0.3) - (8, 1.8)", "ScreenDisplay: Polyline (0, 1.05) - (8.5, 1.05)", "ScreenDisplay: Polyline (6.75, 0) - (6.75, 11)"},
                     pWriter.ToString.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        ' Nothing is left in the display's drawn list, which shows the flash was erased after
        ' drawing.
        Assert.Empty(DirectCast(pApp.MxDocument.PageLayout.ScreenDisplay, ESRI.ArcGIS.Display.ScreenDisplay).Drawn)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheRolesAfterYesOnly()
        Dim pWindow As TOCWindow = Nothing
        Dim pApp As ArcMapApplication = AtlasPanel(pWindow)
        SelectRows(pWindow, 2)
        ' Answering No leaves all five rows.
        Answer(DialogResult.No, Sub() pWindow.ButtonDeletePropertiess.PerformClick())
        Assert.Equal(5, Rows(pWindow).Length)
        ' Row 2 is selected again, so the Yes pass works on Sheet Title whatever the No pass left
        ' selected.
        SelectRows(pWindow, 2)
        ' "Can't Undo" is the only dialog raised, and Yes confirms it.
        Assert.Equal({"Can't Undo"}, Answer(DialogResult.Yes, Sub() pWindow.ButtonDeletePropertiess.PerformClick()))
        Assert.DoesNotContain("Sheet Title: Geo-Text", Rows(pWindow))
        Dim pTitle As IElementProperties = DirectCast(pApp.MxDocument.PageLayout, PageLayout).Elements(2)
        ' The delete removes the role keys but keeps the element's property set, now with a count
        ' of 0.
        Assert.Equal(0, DirectCast(pTitle.CustomProperty, IPropertySet).Count)
    End Sub

    <Fact>
    Public Sub RefreshListsARoleAddedSince()
        Dim pWindow As TOCWindow = Nothing
        Dim pApp As ArcMapApplication = AtlasPanel(pWindow)
        Dim pOverview As IElementProperties = DirectCast(pApp.MxDocument.PageLayout, PageLayout).Elements(1)
        ' The role is added straight to the element's property set, so the panel cannot know about
        ' it until Refresh reloads.
        DirectCast(pOverview.CustomProperty, IPropertySet).SetProperty("ThematicSeries", "")
        pWindow.ButtonRefresh.PerformClick()
        ' The added role follows the existing one in the row.
        Assert.Equal("Overview: Series Locator Frame, Thematic Series Frame", Rows(pWindow)(1))
    End Sub

    <Fact>
    Public Sub ButtonsFollowTheSelectionAndAWrongSelectionIsTold()
        Dim pWindow As TOCWindow = Nothing
        AtlasPanel(pWindow)
        Dim pEnabled As Func(Of Boolean()) = Function() {pWindow.ButtonEditProperties.Enabled, pWindow.ButtonFlash.Enabled, pWindow.ButtonDeletePropertiess.Enabled}
        SelectRows(pWindow, 0)
        Assert.Equal({True, True, True}, pEnabled())
        SelectRows(pWindow, 0, 1)
        ' With two rows selected, Edit and Flash need a single element and are disabled, while
        ' Delete still works on several.
        Assert.Equal({False, False, True}, pEnabled())
        ' Each handler, called directly, tells the user with its own message box, so two dialogs
        ' come back.
        Assert.Equal({"Select One Element!", "Select One Element!"}, Answer(DialogResult.OK, Sub()
                                                                                                 Handler(pWindow, "ButtonEditProperties_Click")
                                                                                                 Handler(pWindow, "ButtonFlash_Click")
                                                                                             End Sub))
        SelectRows(pWindow)
        Assert.Equal({False, False, False}, pEnabled())
        ' With nothing selected, Delete reports that instead of acting.
        Assert.Equal({"Nothing Selected!"}, Answer(DialogResult.OK, Sub() Handler(pWindow, "ButtonDeletePropertiess_Click")))
    End Sub

    <Fact>
    Public Sub ActivatingALayoutReloadsThePanel()
        Dim pWindow As TOCWindow = Nothing
        AtlasPanel(pWindow)
        ' A new empty layout, PageLayout2, is created and activated. The panel then shows its
        ' contents, which are none.
        pWindow.mnuNewPageLayout_Click(Nothing, EventArgs.Empty)
        pWindow.SetCurrent("PageLayout2")
        pWindow.mnuPageLayoutActivate_Click(Nothing, EventArgs.Empty)
        Assert.Empty(Rows(pWindow))
        pWindow.SetCurrent("PageLayout1")
        pWindow.mnuPageLayoutActivate_Click(Nothing, EventArgs.Empty)
        ' Switching back to PageLayout1 reloads its five role rows.
        Assert.Equal(5, Rows(pWindow).Length)
    End Sub

    <Fact>
    Public Sub RefreshLayoutRefreshesTheActiveView()
        Dim pApp As ArcMapApplication = OpenAtlas()
        Dim iRefreshed As Integer
        ' The lambda counts Refreshed events, so the assertion proves exactly one refresh per
        ' click.
        AddHandler DirectCast(pApp.MxDocument.PageLayout, PageLayout).Refreshed, Sub() iRefreshed += 1
        Window(pApp).tsbtnRefreshLayout.PerformClick()
        Assert.Equal(1, iRefreshed)
    End Sub

    <Fact>
    Public Sub PreviewAndSectionPropertiesTellTheCurrentNode()
        Dim pApp As ArcMapApplication = OpenAtlas()
        Dim pWindow As TOCWindow = Window(pApp)
        pWindow.SetCurrent("PageLayout1")
        pWindow.tsbtnPreview.PerformClick()
        ' The status message has the form "action: node text (node type)".
        Assert.Equal("Preview Pages: Default Layout (Active) (PageLayout)", pApp.StatusBar.Message(0))
        pWindow.mnuSectionProperties_Click(Nothing, EventArgs.Empty)
        Assert.Equal("Section Properties: Default Layout (Active) (PageLayout)", pApp.StatusBar.Message(0))
    End Sub

    <Fact>
    Public Sub ShowToolbarDocksTheLayoutsToolbarOrSaysItIsVisible()
        Dim pApp As ArcMapApplication = OpenAtlas()
        Dim pWindow As TOCWindow = Window(pApp)
        ' Single requires exactly one toolbar with this ProgID.
        Dim pBar As CommandBar = pApp.Toolbars.Single(Function(t) t.ProgID = "FENDEVEXLayoutsTB.FENDEVEXLayoutsToolbar")
        Assert.False(pBar.IsVisible)
        ' The first call docks the hidden toolbar without any dialog.
        Assert.Empty(Answer(DialogResult.OK, Sub() pWindow.mnuShowToolbar_Click(Nothing, EventArgs.Empty)))
        Assert.True(pBar.IsVisible)
        ' A second call only reports that the toolbar is already visible.
        Assert.Equal({"Toolbar Visible"}, Answer(DialogResult.OK, Sub() pWindow.mnuShowToolbar_Click(Nothing, EventArgs.Empty)))
    End Sub

    <Fact>
    Public Sub RefreshTocRebuildsTheTreeAndOptionsOpensTheOptionsDialog()
        Dim pWindow As TOCWindow = Window(OpenAtlas())
        ' The tree is emptied by hand so the assertion proves the refresh rebuilt it.
        pWindow.tvwLayouts.Nodes.Clear()
        pWindow.tsbtnRefreshTOC.PerformClick()
        Assert.Equal("Page Layouts" & vbLf & "  Default Layout (Active)" & vbLf & "Map Series Layouts" & vbLf & "Book Layouts", TreeText(pWindow))
        ' The options dialog is identified by its title and cancelled, so no option changes.
        Assert.Equal({"Layouts Table of Contents Options"}, Answer(DialogResult.Cancel, Sub() pWindow.tsbtnOptions.PerformClick()))
    End Sub

End Class
