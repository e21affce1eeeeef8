Imports System.Reflection
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports FENDEVEXPageLayouts
Imports FENDEVEXSeriesLayouts
Imports FENDEVEXBookLayouts

''' <summary>
''' The Layouts window's tree and its actions: the tree, new, activate, rename, move, copy and paste, remove,
''' drag and drop, default pages and hide/show pages, each through the window's own handlers on the
''' window the host stand-in creates.
''' </summary>
Public Class LayoutsTests

    Private ReadOnly m_app As ArcMapApplication
    Private ReadOnly m_window As TOCWindow

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own host and window with
    ''' only the default page layout.
    ''' </summary>
    Public Sub New()
        m_app = StartHost()
        m_window = Window(m_app)
    End Sub

    Private ReadOnly Property Pages As FENDEVEXPageLayoutManager
        Get
            ' The three layout managers are private fields of the window, read by name. Tests use
            ' them to build data and to check stored state without going through the tree.
            Return Member(Of FENDEVEXPageLayoutManager)(m_window, "m_FENDEVEXPageLayoutManager")
        End Get
    End Property

    Private ReadOnly Property Series As FENDEVEXSeriesLayoutManager
        Get
            Return Member(Of FENDEVEXSeriesLayoutManager)(m_window, "m_FENDEVEXSeriesLayoutManager")
        End Get
    End Property

    Private ReadOnly Property Books As FENDEVEXBookLayoutManager
        Get
            Return Member(Of FENDEVEXBookLayoutManager)(m_window, "m_FENDEVEXBookLayoutManager")
        End Get
    End Property

    ''' <summary>A layout whose map series frame lists these pages.</summary>
    Private Shared Function SeriesLayout(ByVal ParamArray sPages As String()) As IPageLayout
        Dim pRoles As New PropertySet
        ' The MapSeries role value lists the pages joined by ";". The tree shows them as separate
        ' page nodes, for example North, South and East.
        pRoles.SetProperty("MapSeries", String.Join(";", sPages))
        Dim pLayout As New PageLayout
        ' The frame's name is the same joined list, so Elements reports a series layout as, for
        ' example, "North;South;East".
        pLayout.Elements.Add(New MapFrame With {.Name = String.Join(";", sPages), .CustomProperty = pRoles})
        Return pLayout
    End Function

    ''' <summary>Page layout 1, series "Atlas" (3 pages), book 1 with section 1 (T1, 2 pages) and section 2 (T2, 3 pages).</summary>
    Private Sub BuildAll()
        ' The keys this creates are SeriesLayout1, Book1, Section1, SectionTemplate1, Section2 and
        ' SectionTemplate2, which later tests use by name.
        Series.Add(SeriesLayout("North", "South", "East"), "Atlas")
        Books.AddNewBook()
        Books.AddNewSection("Book1")
        Books.AddTemplate("Section1", SeriesLayout("A 1", "B 2"), "T1")
        Books.AddNewSection("Book1")
        Books.AddTemplate("Section2", SeriesLayout("Sheet (1)", "Sheet (2)", "Cover"), "T2")
        ' Changes made through the managers do not reach the tree by themselves, so it is rebuilt
        ' here.
        m_window.RefreshTOC()
    End Sub

    ''' <summary>Makes the node current and runs the handler, answering its dialogs; returns their titles.</summary>
    Private Function Act(ByVal sKey As String, ByVal pHandler As Action(Of Object, EventArgs), Optional ByVal eResult As DialogResult = DialogResult.OK, Optional ByVal sText As String = Nothing) As List(Of String)
        ' The handlers act on the window's current node, so it must be set before the handler is
        ' invoked.
        m_window.SetCurrent(sKey)
        ' The optional text is passed to Answer for dialogs that ask for input, such as the rename
        ' prompts.
        Return Answer(eResult, Sub() pHandler(Nothing, EventArgs.Empty), sText)
    End Function

    ''' <summary>Sets one of the add-in's module globals.</summary>
    Private Shared Sub SetGlobal(ByVal sName As String, ByVal pValue As Object)
        ' The global is a public shared field of the add-in's module, found through the window's
        ' assembly. Passing Nothing resets it to its default.
        GetType(TOCWindow).Assembly.GetType("DormeNia.General_Functions").GetField(sName).SetValue(Nothing, pValue)
    End Sub

    ''' <summary>Raises a tree event as the control does (OnNodeMouseClick, OnAfterLabelEdit, ...).</summary>
    Private Sub Raise(ByVal sMethod As String, ByVal e As EventArgs)
        ' TreeView's protected On* methods are invoked by reflection, so the window's handlers run
        ' as if the user had clicked or edited.
        GetType(TreeView).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m_window.tvwLayouts, New Object() {e})
    End Sub

    ''' <summary>Drags one node onto another (the state ItemDrag and DragDrop leave) and picks the item from the drop menu.</summary>
    Private Sub Drop(ByVal sDragged As String, ByVal sTarget As String, ByVal sMenuItem As String)
        m_window.SetCurrent(sDragged)
        ' These two private fields are the state that ItemDrag and DragDrop leave behind. The drop
        ' menu item reads them: the dragged node is the current one, and the target key is stored
        ' in m_DragDropNodeKey.
        GetType(TOCWindow).GetField("m_bIsDragandDrop", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(m_window, True)
        GetType(TOCWindow).GetField("m_DragDropNodeKey", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(m_window, sTarget)
        Member(Of ToolStripMenuItem)(m_window, sMenuItem).PerformClick()
    End Sub

    Private Function Node(ByVal sKey As String) As TreeNode
        ' Find searches every level, and the first match is used. A missing key makes the (0)
        ' index throw.
        Return m_window.tvwLayouts.Nodes.Find(sKey, True)(0)
    End Function

    Private Function Bold(ByVal sKey As String) As Boolean
        ' A node with no NodeFont of its own uses the tree's font and counts as not bold.
        Return Node(sKey).NodeFont IsNot Nothing AndAlso Node(sKey).NodeFont.Bold
    End Function

    Private Shared Function Elements(ByVal pLayout As IPageLayout) As String
        Return String.Join(",", DirectCast(pLayout, PageLayout).Elements.Select(Function(e) DirectCast(e, IElementProperties).Name))
    End Function

    Private Shared Function Joined(ByVal pKeys As Collection) As String
        Return String.Join(",", pKeys.Cast(Of String)())
    End Function

    Private Function Names(ByVal pNodes As TreeNodeCollection) As IEnumerable(Of String)
        ' Names are listed depth-first, each node before its children, so duplicate keys anywhere
        ' in the tree can be counted.
        Return pNodes.Cast(Of TreeNode).SelectMany(Function(n) {n.Name}.Concat(Names(n.Nodes)))
    End Function

    Private Function Tree() As String
        ' Line feeds become "|" so a whole tree can be compared as one line.
        Return TreeText(m_window).Replace(vbLf, "|")
    End Function

    <Fact>
    Public Sub TreeListsLayoutsSeriesPagesAndBookPagesNumberedThroughTheBook()
        BuildAll()
        ' Series pages keep their labels, but book pages are renumbered through the whole book. "A
        ' 1" becomes "A (1)", Section 2 goes on at "Sheet (3)" after Section 1's two pages, and
        ' "Cover" becomes "5".
        Assert.Equal("Page Layouts|  Default Layout (Active)|Map Series Layouts|  Atlas|    North|    South|    East|Book Layouts|  Book 1|    Section 1|      T1|        A (1)|        B (2)|    Section 2|      T2|        Sheet (3)|        Sheet (4)|        5", Tree())
        Node("SeriesLayout1").Collapse()
        m_window.RefreshTOC()
        ' A refresh keeps each node's expanded or collapsed state instead of resetting it.
        Assert.Equal({False, True}, {Node("SeriesLayout1").IsExpanded, Node("SectionTemplate2").IsExpanded})
    End Sub

    <Fact>
    Public Sub NewItemsComeFromTheContextMenusAndASecondTemplateNeedsPro()
        Act("PageLayouts", AddressOf m_window.mnuNewPageLayout_Click)
        Act("SeriesLayouts", AddressOf m_window.mnuNewSeriesTemplate_Click)
        Act("BookLayouts", AddressOf m_window.mnuNewBookLayout_Click)
        Act("Book1", AddressOf m_window.mnuNewSection_Click)
        Act("Section1", AddressOf m_window.mnuSectionNewTemplate_Click)
        ' A section already holding a template refuses a second one with this dialog, so the tree
        ' still has one template.
        Assert.Equal({"Can't Add Template!"}, Act("Section1", AddressOf m_window.mnuSectionNewTemplate_Click))
        Assert.Equal("Page Layouts|  Default Layout (Active)|  Page Layout 2|Map Series Layouts|  Series Template 1|    Page 1|Book Layouts|  Book 1|    Section 1|      Template 1|        Page (1)", Tree())
        ' The tree has eleven nodes and eleven distinct names, so each node has its own key.
        Assert.Equal(11, Names(m_window.tvwLayouts.Nodes).Distinct().Count())
    End Sub

    <Fact>
    Public Sub ActivatingSavesTheOutgoingLayoutAndPutsTheNewOneInTheDocument()
        BuildAll()
        ' The text element marks edits made in the document since PageLayout1 was activated.
        m_app.MxDocument.PageLayout.AddElement(New TextElement With {.Name = "Edit"}, 0)
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateActivate_Click)
        ' Activating another layout first saves the outgoing one. The stored copy of PageLayout1
        ' now holds the edit.
        Assert.Equal("Edit", Elements(Pages.Copy("PageLayout1")))
        Assert.Equal("North;South;East", Elements(m_app.MxDocument.PageLayout))
        Assert.Equal("Atlas (Active)", Node("SeriesLayout1").Text)
        ' The first page is shown bold as the default page of the newly active template.
        Assert.True(Bold("SeriesLayout1Page1"))
        Assert.Equal("Default Layout", Node("PageLayout1").Text)

        m_app.MxDocument.PageLayout.AddElement(New TextElement With {.Name = "Edit"}, 0)
        Act("SectionTemplate2", AddressOf m_window.mnuActivateTemplate_Click)
        ' The series layout is also saved on the way out, with its frame plus the new edit.
        Assert.Equal("North;South;East,Edit", Elements(Series.Copy("SeriesLayout1")))
        Assert.Equal("T2 (Active)", Node("SectionTemplate2").Text)
        Assert.True(Bold("SectionTemplate2Page1"))

        Act("PageLayout1", AddressOf m_window.mnuPageLayoutActivate_Click)
        Assert.Equal("Edit", Elements(m_app.MxDocument.PageLayout))
        ' Activating the active layout again only shows this message.
        Assert.Equal({"Already Active"}, Act("PageLayout1", AddressOf m_window.mnuPageLayoutActivate_Click))
        DirectCast(m_app.FindExtensionByCLSID(New UID With {.Value = "esriEditor.Editor"}), ESRI.ArcGIS.Editor.IEditor).StartEditing()
        ' While an edit session is open, activation is refused with this message, and PageLayout1
        ' stays active.
        Assert.Equal({"Stop Editing Session"}, Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateActivate_Click))
        Assert.Equal("Default Layout (Active)", Node("PageLayout1").Text)
    End Sub

    <Fact>
    Public Sub ABlankSeriesTemplateActivatesOnItsOnePage()
        Act("SeriesLayouts", AddressOf m_window.mnuNewSeriesTemplate_Click)
        ' A new series template has the single page "Page 1" and activates without any dialog.
        Assert.Empty(Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateActivate_Click))
        Assert.Equal({"Series Template 1 (Active)", "SeriesLayout"}, {Node("SeriesLayout1").Text, m_window.ActiveNodeType})
        Assert.True(Bold("SeriesLayout1Page1"))
    End Sub

    <Fact>
    Public Sub ASingleOrDoubleClickActivatesAsTheOptionSays()
        BuildAll()
        Try
            SetGlobal("g_bActivateOnSingleClick", True)
            ' With the global True, a single left click activates the clicked layout.
            Raise("OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Node("SeriesLayout1"), MouseButtons.Left, 1, 0, 0))
            Assert.Equal("Atlas (Active)", Node("SeriesLayout1").Text)
            SetGlobal("g_bActivateOnSingleClick", False)
            Raise("OnNodeMouseClick", New TreeNodeMouseClickEventArgs(Node("SectionTemplate1"), MouseButtons.Left, 1, 0, 0))
            Assert.Equal("T1", Node("SectionTemplate1").Text)
            ' With the global False, a single click leaves T1 inactive and only a double click
            ' activates it.
            Raise("OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(Node("SectionTemplate1"), MouseButtons.Left, 2, 0, 0))
            Assert.Equal("T1 (Active)", Node("SectionTemplate1").Text)
        Finally
            ' Finally resets the global so later tests see the default click behaviour.
            SetGlobal("g_bActivateOnSingleClick", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub RenameByMenuAndByEditingTheLabel()
        BuildAll()
        Act("PageLayout1", AddressOf m_window.mnuRenamePageLayout_Click, DialogResult.OK, "Main")
        ' Cancel discards the typed name, so the layout keeps "Atlas".
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateRename_Click, DialogResult.Cancel, "Lost")
        ' A name of only spaces leaves the book as "Book 1".
        Act("Book1", AddressOf m_window.mnuRenameBookLayout_Click, DialogResult.OK, "  ")
        Act("Section1", AddressOf m_window.mnuRenameSection_Click, DialogResult.OK, "Intro")
        Act("SectionTemplate1", AddressOf m_window.mnuRenameTemplate_Click, DialogResult.OK, "Cover")
        Assert.Equal({"Main", "Atlas", "Book 1", "Intro", "Cover"}, {Pages.Name("PageLayout1"), Series.Name("SeriesLayout1"), Books.BookName("Book1"), Books.SectionName("Section1"), Books.TemplateName("SectionTemplate1")})
        ' The active node shows its new name with the " (Active)" suffix kept.
        Assert.Equal("Main (Active)", Node("PageLayout1").Text)

        m_app.MainForm.Show()
        ' The form and the dockable window are shown, and pending messages are processed, so the
        ' tree has a visible handle that label editing needs.
        m_app.DockableWindows.Single().Show(True)
        Application.DoEvents()
        For Each sKey As String In {"SeriesLayouts", "SeriesLayout1Page1", "SeriesLayout1"}
            m_window.SetCurrent(sKey)
            Node(sKey).BeginEdit()
            ' Label editing is allowed on the series layout node but not on the group node or a
            ' page node.
            Assert.Equal(sKey = "SeriesLayout1", Node(sKey).IsEditing)
        Next
        ' The edit box is a child control of the tree while a label is being edited. Ending the
        ' edit with cancel False commits its text through the after-label-edit handler.
        m_window.tvwLayouts.Controls.OfType(Of TextBox).Single().Text = "Maps"
        Node("SeriesLayout1").EndEdit(False)
        Assert.Equal("Maps", Series.Name("SeriesLayout1"))
        m_app.MainForm.Close()
    End Sub

    <Fact>
    Public Sub MovesFollowTheMenuAndItsItemsAreEnabledByPosition()
        BuildAll()
        Pages.AddNew()
        Pages.AddNew()
        Series.AddNew()
        Books.AddNewBook()
        ' The new template gets the key SectionTemplate3, so Section1 then holds SectionTemplate1
        ' and SectionTemplate3.
        Books.AddNewTemplate("Section1")
        m_window.RefreshTOC()
        Act("PageLayout1", AddressOf m_window.mnuMovePageLayoutBottom_Click)
        Act("PageLayout1", AddressOf m_window.mnuMovePageLayoutUp_Click)
        ' Trace: 1,2,3 becomes 2,3,1 after Bottom, then 2,1,3 after Up.
        Assert.Equal("PageLayout2,PageLayout1,PageLayout3", Joined(Pages.Keys))
        Act("PageLayout3", AddressOf m_window.mnuMovePageLayoutTop_Click)
        Act("PageLayout3", AddressOf m_window.mnuMovePageLayoutDown_Click)
        ' Trace: 2,1,3 becomes 3,2,1 after Top, then 2,3,1 after Down.
        Assert.Equal("PageLayout2,PageLayout3,PageLayout1", Joined(Pages.Keys))
        ' The tree nodes are reordered to match the manager's keys.
        Assert.Equal({"PageLayout2", "PageLayout3", "PageLayout1"}, Node("PageLayouts").Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray())
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateMoveDown_Click)
        Act("Book2", AddressOf m_window.mnuBookLayoutMoveTop_Click)
        Act("Section2", AddressOf m_window.mnuSectionMoveUp_Click)
        Act("SectionTemplate3", AddressOf m_window.mnuTemplateMoveUp_Click)
        ' Each kind keeps its own order list, and a book's sections and a section's templates are
        ' ordered within their parent.
        Assert.Equal({"SeriesLayout2,SeriesLayout1", "Book2,Book1", "Section2,Section1", "SectionTemplate3,SectionTemplate1"}, {Joined(Series.Keys), Joined(Books.BookKeys), Joined(Books.SectionKeys("Book1")), Joined(Books.TemplateKeys("Section1"))})

    End Sub

    <Fact>
    Public Sub TheContextMenuOffersEachKindItsItemsWithMovesEnabledByPosition()
        BuildAll()
        Pages.AddNew()
        m_window.RefreshTOC()
        m_app.MainForm.Show()
        m_app.DockableWindows.Single().Show(True)
        Dim pMenu As ContextMenuStrip = Member(Of ContextMenuStrip)(m_window, "mnuTreeViewContextMenu")
        Dim pShown As New List(Of String)
        For Each sKey As String In {"PageLayouts", "PageLayout1", "PageLayout2", "SeriesLayout1", "Book1", "Section1", "SectionTemplate1", "SeriesLayout1Page1"}
            Dim pAt As System.Drawing.Rectangle = Node(sKey).Bounds
            ' A right mouse down inside the node's bounds makes that node current before the menu
            ' opens.
            Raise("OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, pAt.X + 2, pAt.Y + 2, 0))
            ' Showing the menu raises its Opening event, which sets which items are visible and
            ' enabled for the current node.
            pMenu.Show(m_window.tvwLayouts, System.Drawing.Point.Empty)
            Application.DoEvents()
            ' Separators have empty text, so only visible items with text are recorded.
            pShown.Add(String.Join(",", pMenu.Items.Cast(Of ToolStripItem).Where(Function(i) i.Visible AndAlso i.Text <> "").Select(Function(i) i.Text)))
            pMenu.Close()
            If sKey.StartsWith("PageLayout") AndAlso sKey.Length > 11 Then
                Assert.Equal(sKey = "PageLayout2", Member(Of ToolStripMenuItem)(m_window, "mnuMovePageLayoutTop").Enabled)
                Assert.Equal(sKey = "PageLayout1", Member(Of ToolStripMenuItem)(m_window, "mnuMovePageLayoutBottom").Enabled)
            End If
        Next
        m_app.MainForm.Close()
        Dim pOpening As New System.ComponentModel.CancelEventArgs
        ' A current key that matches no node makes the Opening handler cancel the menu.
        GetType(TOCWindow).GetField("m_pCurrentNodeKey", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(m_window, "PageLayout9")
        m_window.TreeViewContextMenu_Opening(pMenu, pOpening)
        Assert.True(pOpening.Cancel)
        ' Each node kind gets its own items. The "*" items on sections and templates go with the
        ' license note that ends those menus.
        Assert.Equal({"New Page Layout,Paste,Hide/Show Series and Book Pages,Show Layout Manager Toolbar...", "Activate,Rename...,Order,Copy,Paste,Remove...", "Activate,Rename...,Order,Copy,Paste,Remove...", "Activate,Rename...,Order,Copy,Paste,Remove...", "New Section,Rename...,Order,Remove...",
                      "New Template *,Rename...,Order,Paste*,Remove Section...,Section Properties...,* Pro License Required For Multiple Templates", "Activate,Rename...,Order,Copy,Paste*,Remove...,* Pro License Required For Multiple Templates", "Display Page"}, pShown)
    End Sub

    <Fact>
    Public Sub CopyAndPasteBetweenTheListsTakeTheActiveLayoutFromTheDocument()
        BuildAll()
        Books.AddNewSection("Book1")
        m_window.RefreshTOC()
        ' The edit exists only in the document, so a copy of the active layout must be taken from
        ' the document to include it.
        m_app.MxDocument.PageLayout.AddElement(New TextElement With {.Name = "Edit"}, 0)
        Act("PageLayout1", AddressOf m_window.mnuCopyPageLayout_Click)
        Act("SeriesLayouts", AddressOf m_window.mnuSeriesLayoutsPaste_Click)
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateCopy_Click)
        Act("PageLayouts", AddressOf m_window.mnuPageLayoutsPaste_Click)
        Act("SectionTemplate1", AddressOf m_window.mnuTemplateCopy_Click)
        Act("Section3", AddressOf m_window.mnuSectionPaste_Click)
        ' The pasted series layout keeps the page layout's name and the document edit.
        Assert.Equal({"Default Layout", "Edit"}, {Series.Name("SeriesLayout2"), Elements(Series.Copy("SeriesLayout2"))})
        Assert.Equal({"Atlas", "North;South;East"}, {Pages.Name("PageLayout2"), Elements(Pages.Copy("PageLayout2"))})
        ' The template pasted into the new Section 3 continues the book's page numbering after
        ' Section 2's five pages, so its pages become A (6) and B (7). Skip(22) jumps to its
        ' lines.
        Assert.Equal("T1|A (6)|B (7)", String.Join("|", TreeText(m_window).Split(CChar(vbLf)).Skip(22).Select(Function(s) s.Trim())))
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateCopy_Click)
        ' Section 1 already has a template, so pasting another into it is refused.
        Assert.Equal({"Can't Add Template!"}, Act("SectionTemplate1", AddressOf m_window.mnuTemplatePaste_Click))
    End Sub

    <Fact>
    Public Sub RemoveEachKindAfterYes()
        BuildAll()
        Pages.AddNew()
        m_window.RefreshTOC()
        ' No leaves PageLayout2 in place. The confirmation dialog is titled "Can't Undo".
        Assert.Equal({"Can't Undo"}, Act("PageLayout2", AddressOf m_window.mnuRemovePageLayout_Click, DialogResult.No))
        Act("PageLayout2", AddressOf m_window.mnuRemovePageLayout_Click, DialogResult.Yes)
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateRemove_Click, DialogResult.Yes)
        Act("SectionTemplate2", AddressOf m_window.mnuRemoveTemplate_Click, DialogResult.Yes)
        ' Section 2's template has already been removed, so the section goes with nothing left
        ' inside it.
        Act("Section2", AddressOf m_window.mnuRemoveSection_Click, DialogResult.Yes)
        Assert.Equal("Page Layouts|  Default Layout (Active)|Map Series Layouts|Book Layouts|  Book 1|    Section 1|      T1|        A (1)|        B (2)", Tree())
        ' Removing the book also removes its section and template nodes.
        Act("Book1", AddressOf m_window.mnuRemoveBookLayout_Click, DialogResult.Yes)
        Assert.Equal("Page Layouts|  Default Layout (Active)|Map Series Layouts|Book Layouts", Tree())
    End Sub

    <Fact>
    Public Sub RemovingTheLastLayoutCreatesADefaultOne()
        ' Removing the only layout of all three lists creates and activates a new default page
        ' layout, with a second dialog saying so.
        Assert.Equal({"Can't Undo", "Creating Default Layout"}, Act("PageLayout1", AddressOf m_window.mnuRemovePageLayout_Click, DialogResult.Yes))
        Assert.Equal("Page Layouts|  Page Layout 2 (Active)|Map Series Layouts|Book Layouts", Tree())
        Books.AddNewBook()
        Books.AddNewSection("Book1")
        Books.AddTemplate("Section1", SeriesLayout("A 1"), "Only")
        m_window.RefreshTOC()
        Act("SectionTemplate1", AddressOf m_window.mnuActivateTemplate_Click)
        Act("PageLayout2", AddressOf m_window.mnuRemovePageLayout_Click, DialogResult.Yes)
        ' The only template left is active, and no page or series layout exists, so removing it
        ' creates a default page layout again. The emptied Section 1 remains.
        Assert.Equal({"Can't Undo", "Creating Default Layout"}, Act("SectionTemplate1", AddressOf m_window.mnuRemoveTemplate_Click, DialogResult.Yes))
        Assert.Equal("Page Layouts|  Page Layout 1 (Active)|Map Series Layouts|Book Layouts|  Book 1|    Section 1", Tree())
    End Sub

    <Fact>
    Public Sub RemovingTheActiveLayoutActivatesAnother()
        BuildAll()
        Pages.Add(SeriesLayout("Second"), "Second")
        m_window.RefreshTOC()
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateActivate_Click)
        ' Removing the active series layout makes PageLayout1 active again.
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateRemove_Click, DialogResult.Yes)
        Assert.Equal("Default Layout (Active)", Node("PageLayout1").Text)
        Act("PageLayout1", AddressOf m_window.mnuRemovePageLayout_Click, DialogResult.Yes)
        ' Removing the active page layout activates the remaining one and puts its contents in the
        ' document.
        Assert.Equal({"Second (Active)", "Second"}, {Node("PageLayout2").Text, Elements(m_app.MxDocument.PageLayout)})
        Act("SectionTemplate1", AddressOf m_window.mnuActivateTemplate_Click)
        Act("SectionTemplate1", AddressOf m_window.mnuRemoveTemplate_Click, DialogResult.Yes)
        ' Removing the active template activates the book's other template.
        Assert.Equal({"T2 (Active)", "Sheet (1);Sheet (2);Cover"}, {Node("SectionTemplate2").Text, Elements(m_app.MxDocument.PageLayout)})
        Act("SectionTemplate2", AddressOf m_window.mnuRemoveTemplate_Click, DialogResult.Yes)
        ' When no template is left, activation falls back to the page layout "Second".
        Assert.Equal({"Second (Active)", "Second", "0"}, {Node("PageLayout2").Text, Elements(m_app.MxDocument.PageLayout), CStr(Books.AllTemplateCount)})
    End Sub

    <Fact>
    Public Sub RemovingTheBookOrSectionOfTheActiveTemplateFallsBackToASeriesLayout()
        Series.Add(SeriesLayout("North", "South"), "Atlas")
        ' The same setup runs twice, removing the book once and only the section once. Both times
        ' the keys Book1, Section1 and SectionTemplate1 are used.
        For Each sRemove As String In {"Book1", "Section1"}
            Books.AddNewBook()
            Books.AddNewSection("Book1")
            Books.AddTemplate("Section1", SeriesLayout("A 1"), "T1")
            m_window.RefreshTOC()
            Act("SectionTemplate1", AddressOf m_window.mnuActivateTemplate_Click)
            ' The page layout is removed, when one exists, so the series layout is the only place
            ' left to fall back to.
            If Pages.Count > 0 Then Act("PageLayout1", AddressOf m_window.mnuRemovePageLayout_Click, DialogResult.Yes)
            Act(sRemove, If(sRemove = "Book1", New Action(Of Object, EventArgs)(AddressOf m_window.mnuRemoveBookLayout_Click), AddressOf m_window.mnuRemoveSection_Click), DialogResult.Yes)
            Assert.Equal({"Atlas (Active)", "North;South", "0"}, {Node("SeriesLayout1").Text, Elements(m_app.MxDocument.PageLayout), CStr(Books.AllTemplateCount)})
        Next
    End Sub

    <Fact>
    Public Sub DragAndDropCopiesMovesAcrossListsOrCancels()
        BuildAll()
        ' Cancel leaves every list unchanged.
        Drop("SectionTemplate1", "PageLayouts", "mnuDragDropCancel")
        ' Dropped onto a section, a series layout is copied as a new template, even though Section
        ' 1 already holds one.
        Drop("SeriesLayout1", "Section1", "mnuDragDropCopy")
        ' Move takes the active page layout out of the page list and into the series list. It
        ' stays active there, as the "(Active)" text shows.
        Drop("PageLayout1", "SeriesLayout1", "mnuDragDropMove")
        Assert.Equal({"", "SeriesLayout1,SeriesLayout2", "SectionTemplate1,SectionTemplate3"}, {Joined(Pages.Keys), Joined(Series.Keys), Joined(Books.TemplateKeys("Section1"))})
        Assert.Equal({"Default Layout (Active)", "Atlas"}, {Node("SeriesLayout2").Text, Node("SectionTemplate3").Text})
        Assert.Equal(Elements(Books.CopyTemplate("SectionTemplate3")), Elements(Series.Copy("SeriesLayout1")))
    End Sub

    <Fact>
    Public Sub DragReordersWithinOneListOnePlaceAtATime()
        Pages.AddNew()
        Pages.AddNew()
        Pages.AddNew()
        Books.AddNewBook()
        Books.AddNewSection("Book1")
        Books.AddNewTemplate("Section1")
        Books.AddNewTemplate("Section1")
        m_window.RefreshTOC()
        Drop("PageLayout1", "PageLayout3", "mnuDragDropMove")
        Drop("PageLayout4", "PageLayout2", "mnuDragDropMove")
        Drop("PageLayout3", "PageLayouts", "mnuDragDropMove")
        Drop("SectionTemplate1", "SectionTemplate2", "mnuDragDropMove")
        ' These are the final orders after the three page drops and the template drop. Dropping
        ' template 1 onto template 2 reverses the pair.
        Assert.Equal({"PageLayout4,PageLayout2,PageLayout3,PageLayout1", "SectionTemplate2,SectionTemplate1"}, {Joined(Pages.Keys), Joined(Books.TemplateKeys("Section1"))})
    End Sub

    <Fact>
    Public Sub SetDefaultPageIsRefusedHereButTheStoredDefaultPageIsShownBold()
        BuildAll()
        Act("SeriesLayout1Page3", AddressOf m_window.mnuSeriesLayoutPageSetDefault_Click)
        Act("SectionTemplate2Page2", AddressOf m_window.mnuTemplatePageSetDefault_Click)
        ' The menu items leave both default pages at 1, and the active layout does not change.
        Assert.Equal({1, 1}, {Series.TemplateDefaultPage("SeriesLayout1"), Books.TemplateDefaultPage("SectionTemplate2")})
        Assert.Equal("Default Layout (Active)", Node("PageLayout1").Text)
        Series.SetTemplateDefaultPage("SeriesLayout1", 3)
        Books.SetTemplateDefaultPage("SectionTemplate2", 2)
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateActivate_Click)
        ' When the series layout is activated, its stored default page 3 is bold, not page 1.
        Assert.Equal({False, True}, {Bold("SeriesLayout1Page1"), Bold("SeriesLayout1Page3")})
        Act("SectionTemplate2", AddressOf m_window.mnuActivateTemplate_Click)
        m_window.RefreshTOC()
        ' After the refresh, only the active template's default page is bold, and the series page
        ' is no longer bold.
        Assert.Equal({False, True, False}, {Bold("SectionTemplate2Page1"), Bold("SectionTemplate2Page2"), Bold("SeriesLayout1Page3")})
    End Sub

    <Fact>
    Public Sub PagesPastTheMaximumAreCutOffWithDotsAndNumberingGoesOn()
        ' The global is set before the tree is built, so every page list is cut off after two
        ' entries.
        SetGlobal("g_lListPagesMaximum", 2)
        BuildAll()
        Series.SetTemplateDefaultPage("SeriesLayout1", 3)
        Act("SeriesLayout1", AddressOf m_window.mnuSeriesTemplateActivate_Click)
        ' A "..." node follows the listed pages. Section 2 still numbers from (3) after Section
        ' 1's two pages.
        Assert.Equal("Page Layouts|  Default Layout|Map Series Layouts|  Atlas (Active)|    North|    South|    ...|Book Layouts|  Book 1|    Section 1|      T1|        A (1)|        B (2)|        ...|    Section 2|      T2|        Sheet (3)|        Sheet (4)|        ...", Tree())
        ' The default page 3 is not listed, so the "..." node, keyed with $$MAX, is the one shown
        ' bold.
        Assert.True(Bold("SeriesLayout1Page$$MAX"))
    End Sub

    <Fact>
    Public Sub HideAndShowPages()
        BuildAll()
        Act("PageLayouts", AddressOf m_window.mnuHideShowPages_Click)
        ' Hiding removes every series and book page node and keeps the layouts, sections and
        ' templates.
        Assert.Equal("Page Layouts|  Default Layout (Active)|Map Series Layouts|  Atlas|Book Layouts|  Book 1|    Section 1|      T1|    Section 2|      T2", Tree())
        Act("PageLayouts", AddressOf m_window.mnuHideShowPages_Click)
        ' Showing them again restores the full tree of 18 nodes from BuildAll.
        Assert.Equal(18, m_window.tvwLayouts.GetNodeCount(True))
    End Sub

End Class
