Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI

''' <summary>
''' The window's state that the other parts share: the application, the managers created in Load, the
''' current and copied nodes, the drag state and the node names the automation class reads.
''' </summary>
Partial Public Class TOCWindow

    ''' <summary>
    ''' Host application the window works through. Handlers in the other parts read its Document for
    ''' the live page layout and write progress text to StatusBar.Message(0). Being Friend, it is
    ''' also reachable from outside the class within the assembly.
    ''' </summary>
    Friend m_application As IApplication

    ''' <summary>
    ''' Stores the plain page layouts. Handlers call it to move, add, remove, copy and activate
    ''' them, and to save the active one with Update before another is activated.
    ''' </summary>
    Private m_FENDEVEXPageLayoutManager As FENDEVEXPageLayouts.FENDEVEXPageLayoutManager
    ''' <summary>
    ''' Stores the series layouts. Handlers copy, activate and save them with Update, and fall back
    ''' to its first key when no other layout is left to activate.
    ''' </summary>
    Private m_FENDEVEXSeriesLayoutManager As FENDEVEXSeriesLayouts.FENDEVEXSeriesLayoutManager
    ''' <summary>
    ''' Stores books, the sections in them and the section templates in those sections. Handlers use
    ''' it for ParentBookKey, ParentSectionKey, the template counts and keys, and the removal calls.
    ''' </summary>
    Private m_FENDEVEXBookLayoutManager As FENDEVEXBookLayouts.FENDEVEXBookLayoutManager
    Private m_pMapSeriesManager As FENDEVEXMapSeries.FENDEVEXMapSeriesManager
    Private m_pThematicSeriesManager As FENDEVEXThemes.FENDEVEXThematicSeriesManager
    Private m_pSeriesLocatorManager As FENDEVEXLocator.FENDEVEXSeriesLocatorManager
    Private m_pSeriesKeyManager As FENDEVEXKey.FENDEVEXSeriesKeyManager
    Private m_pSeriesTextManager As FENDEVEXSeriesText.FENDEVEXSeriesTextManager
    Private m_pGeoTextManager As FENDEVEXGeoText.FENDEVEXGeoTextManager
    Private m_pSeriesIndexManager As FENDEVEXSeriesIndex.FENDEVEXSeriesIndexManager
    Private m_pPageIndexManager As FENDEVEXPageIndex.FENDEVEXPageIndexManager
    Private m_pDynamicLegendManager As FENDEVEXDynamicLegend.FENDEVEXDynamicLegendManager
    Private m_pAnchorManager As FENDEVEXAnchor.FENDEVEXAnchorManager
    Private m_pDetailFrameManager As FENDEVEXDetailFrame.FENDEVEXDetailFrameManager

    ''' <summary>The elements listed in the SelriNex panel; item N+1 is grid row N.</summary>
    Private m_pSelriNexElements As Collection

    ''' <summary>
    ''' Node last clicked in the tree. Menu handlers use its Name as the manager key and its Parent
    ''' as the node to select after a removal.
    ''' </summary>
    Private m_pCurrentNode As TreeNode
    ''' <summary>
    ''' Key passed to MoveLayout. The removal handlers set it to the node that should be selected
    ''' once RefreshTreeView rebuilds the tree; it can be left as "" when no replacement key is
    ''' found.
    ''' </summary>
    Private m_pCurrentNodeKey As String
    ''' <summary>
    ''' Key of the node copied for pasting; "" means nothing is copied. The paste handler indexes
    ''' Nodes.Find(key)(0) on it, so the node must still be in the tree when paste runs.
    ''' </summary>
    Private m_pCopyFromPageLayout As String
    Private m_pCopyFromSeriesTemplateLayout As String
    Private m_pCopyFromSectionTemplateLayout As String
    Private m_bDocumentsFirstRefresh As Boolean
    Private m_bIsDragandDrop As Boolean
    Private m_DragDropNodeKey As String

    ''' <summary>
    ''' Text of the active node, set on activation, so it includes the " (Active)" suffix.
    ''' </summary>
    Public Property ActiveNodeName As String
    ''' <summary>
    ''' The removal handlers compare this with "SectionTemplate"; page layout activation always sets
    ''' it to "PageLayout".
    ''' </summary>
    Public Property ActiveNodeType As String
    Public Property CurrentNodeName As String
    Public Property CurrentNodeKey As String
    Public Property CurrentNodeType As String

    ''' <summary>Rebuilds the tree when the host opens a new or saved document.</summary>
    Private Sub SetUpDocumentEvent(ByVal myDocument As IDocument)
        ' CType throws if the document does not support this event interface. Each call adds one
        ' more pair of handlers, so two calls on the same document would run each handler twice
        ' per event.
        Dim pDocEvents As IDocumentEvents_Event = CType(myDocument, IDocumentEvents_Event)
        AddHandler pDocEvents.NewDocument, AddressOf OnNewDocument
        AddHandler pDocEvents.OpenDocument, AddressOf OnOpenDocument
    End Sub

    ''' <summary>
    ''' Joins the menu items, toolbar buttons, tree and element list to their handlers, and hands the
    ''' menu items over to the tree's context menu.
    ''' </summary>
    Private Sub SetUpControlEvents()
        ' The context menu takes its items from MainMenu1's hidden drop-downs as it opens. Under Mono
        ' an item added to a second strip stays in the first, whose layout takes it back and hides
        ' it, so the drop-downs let their items go first.
        For Each pMenu As ToolStripMenuItem In MainMenu1.Items
            pMenu.DropDownItems.Clear()
        Next
        ' Toolbar buttons and the element panel's buttons.
        AddHandler tsbtnRefreshTOC.Click, AddressOf tsbtnRefreshTOC_Click
        AddHandler tsbtnRefreshLayout.Click, AddressOf tsbtnRefreshLayout_Click
        AddHandler tsbtnPreview.Click, AddressOf tsbtnPreview_Click
        AddHandler tsbtnSelriNexElements.Click, AddressOf tsbtnSelriNexElements_Click
        AddHandler tsbtnOptions.Click, AddressOf tsbtnOptions_Click
        AddHandler ButtonDeletePropertiess.Click, AddressOf ButtonDeletePropertiess_Click
        AddHandler ButtonEditProperties.Click, AddressOf ButtonEditProperties_Click
        AddHandler ButtonFlash.Click, AddressOf ButtonFlash_Click
        AddHandler ButtonRefresh.Click, AddressOf ButtonRefresh_Click
        ' Element grid events. Row N matches item N+1 of m_pSelriNexElements.
        AddHandler DataGridElementList.MouseDoubleClick, AddressOf DataGridElementList_MouseDoubleClick
        AddHandler DataGridElementList.SelectionChanged, AddressOf DataGridElementList_SelectionChanged
        ' BeforeLabelEdit and AfterLabelEdit bracket a rename. ItemDrag starts a drag, DragOver
        ' and DragLeave follow it, and DragDrop ends it.
        AddHandler tvwLayouts.AfterLabelEdit, AddressOf tvwLayouts_AfterLabelEdit
        AddHandler tvwLayouts.AfterSelect, AddressOf tvwLayouts_AfterSelect
        AddHandler tvwLayouts.BeforeLabelEdit, AddressOf tvwLayouts_BeforeLabelEdit
        AddHandler tvwLayouts.DragDrop, AddressOf tvwLayouts_DragDrop
        AddHandler tvwLayouts.DragLeave, AddressOf tvwLayouts_DragLeave
        AddHandler tvwLayouts.DragOver, AddressOf tvwLayouts_DragOver
        AddHandler tvwLayouts.ItemDrag, AddressOf tvwLayouts_ItemDrag
        AddHandler tvwLayouts.NodeMouseClick, AddressOf tvwLayouts_NodeMouseClick
        AddHandler tvwLayouts.NodeMouseDoubleClick, AddressOf tvwLayouts_NodeMouseDoubleClick
        ' Mono opens a node's context menu as the right button goes down, before NodeMouseClick (raised
        ' as it comes up) has made the node current for the menu's Opening handler; so the click is
        ' passed on as the button goes down as well.
        AddHandler tvwLayouts.MouseDown, Sub(sender As Object, e As MouseEventArgs)
                                             ' GetNodeAt returns Nothing over empty space, so a
                                             ' right-click there is not forwarded.
                                             Dim pNode As TreeNode = tvwLayouts.GetNodeAt(e.Location)
                                             ' NodeMouseClick is still raised as the button comes
                                             ' up, so a right-click on a node calls the handler
                                             ' twice; the handler must give the same result when
                                             ' repeated.
                                             If e.Button = MouseButtons.Right AndAlso pNode IsNot Nothing Then tvwLayouts_NodeMouseClick(sender, New TreeNodeMouseClickEventArgs(pNode, e.Button, e.Clicks, e.X, e.Y))
                                         End Sub
        ' The menu items' fields still refer to them after the drop-downs were cleared, so these
        ' Click handlers fire wherever the context menu later places the items.
        AddHandler mnuActivateTemplate.Click, AddressOf mnuActivateTemplate_Click
        AddHandler mnuBookLayoutMoveBottom.Click, AddressOf mnuBookLayoutMoveBottom_Click
        AddHandler mnuBookLayoutMoveDown.Click, AddressOf mnuBookLayoutMoveDown_Click
        AddHandler mnuBookLayoutMoveTop.Click, AddressOf mnuBookLayoutMoveTop_Click
        AddHandler mnuBookLayoutMoveUp.Click, AddressOf mnuBookLayoutMoveUp_Click
        AddHandler mnuCopyPageLayout.Click, AddressOf mnuCopyPageLayout_Click
        ' Cancel, Copy and Move are the choices offered when a dragged node is dropped.
        AddHandler mnuDragDropCancel.Click, AddressOf mnuDragDropCancel_Click
        AddHandler mnuDragDropCopy.Click, AddressOf mnuDragDropCopy_Click
        AddHandler mnuDragDropMove.Click, AddressOf mnuDragDropMove_Click
        AddHandler mnuHideShowPages.Click, AddressOf mnuHideShowPages_Click
        AddHandler mnuMovePageLayoutBottom.Click, AddressOf mnuMovePageLayoutBottom_Click
        AddHandler mnuMovePageLayoutDown.Click, AddressOf mnuMovePageLayoutDown_Click
        AddHandler mnuMovePageLayoutTop.Click, AddressOf mnuMovePageLayoutTop_Click
        AddHandler mnuMovePageLayoutUp.Click, AddressOf mnuMovePageLayoutUp_Click
        AddHandler mnuNewBookLayout.Click, AddressOf mnuNewBookLayout_Click
        AddHandler mnuNewPageLayout.Click, AddressOf mnuNewPageLayout_Click
        AddHandler mnuNewSection.Click, AddressOf mnuNewSection_Click
        AddHandler mnuNewSeriesTemplate.Click, AddressOf mnuNewSeriesTemplate_Click
        AddHandler mnuPageLayoutActivate.Click, AddressOf mnuPageLayoutActivate_Click
        AddHandler mnuPageLayoutsPaste.Click, AddressOf mnuPageLayoutsPaste_Click
        AddHandler mnuPastePageLayout.Click, AddressOf mnuPastePageLayout_Click
        AddHandler mnuRemoveBookLayout.Click, AddressOf mnuRemoveBookLayout_Click
        AddHandler mnuRemovePageLayout.Click, AddressOf mnuRemovePageLayout_Click
        AddHandler mnuRemoveSection.Click, AddressOf mnuRemoveSection_Click
        AddHandler mnuRemoveTemplate.Click, AddressOf mnuRemoveTemplate_Click
        AddHandler mnuRenameBookLayout.Click, AddressOf mnuRenameBookLayout_Click
        AddHandler mnuRenamePageLayout.Click, AddressOf mnuRenamePageLayout_Click
        AddHandler mnuRenameSection.Click, AddressOf mnuRenameSection_Click
        AddHandler mnuRenameTemplate.Click, AddressOf mnuRenameTemplate_Click
        AddHandler mnuSectionMoveBottom.Click, AddressOf mnuSectionMoveBottom_Click
        AddHandler mnuSectionMoveDown.Click, AddressOf mnuSectionMoveDown_Click
        AddHandler mnuSectionMoveTop.Click, AddressOf mnuSectionMoveTop_Click
        AddHandler mnuSectionMoveUp.Click, AddressOf mnuSectionMoveUp_Click
        AddHandler mnuSectionNewTemplate.Click, AddressOf mnuSectionNewTemplate_Click
        AddHandler mnuSectionPaste.Click, AddressOf mnuSectionPaste_Click
        AddHandler mnuSectionProperties.Click, AddressOf mnuSectionProperties_Click
        AddHandler mnuSeriesLayoutPageSetDefault.Click, AddressOf mnuSeriesLayoutPageSetDefault_Click
        AddHandler mnuSeriesLayoutsPaste.Click, AddressOf mnuSeriesLayoutsPaste_Click
        AddHandler mnuSeriesTemplateActivate.Click, AddressOf mnuSeriesTemplateActivate_Click
        AddHandler mnuSeriesTemplateCopy.Click, AddressOf mnuSeriesTemplateCopy_Click
        AddHandler mnuSeriesTemplateMoveBottom.Click, AddressOf mnuSeriesTemplateMoveBottom_Click
        AddHandler mnuSeriesTemplateMoveDown.Click, AddressOf mnuSeriesTemplateMoveDown_Click
        AddHandler mnuSeriesTemplateMoveTop.Click, AddressOf mnuSeriesTemplateMoveTop_Click
        AddHandler mnuSeriesTemplateMoveUp.Click, AddressOf mnuSeriesTemplateMoveUp_Click
        AddHandler mnuSeriesTemplatePaste.Click, AddressOf mnuSeriesTemplatePaste_Click
        AddHandler mnuSeriesTemplateRemove.Click, AddressOf mnuSeriesTemplateRemove_Click
        AddHandler mnuSeriesTemplateRename.Click, AddressOf mnuSeriesTemplateRename_Click
        AddHandler mnuShowToolbar.Click, AddressOf mnuShowToolbar_Click
        AddHandler mnuTemplateCopy.Click, AddressOf mnuTemplateCopy_Click
        AddHandler mnuTemplateMoveBottom.Click, AddressOf mnuTemplateMoveBottom_Click
        AddHandler mnuTemplateMoveDown.Click, AddressOf mnuTemplateMoveDown_Click
        AddHandler mnuTemplateMoveTop.Click, AddressOf mnuTemplateMoveTop_Click
        AddHandler mnuTemplateMoveUp.Click, AddressOf mnuTemplateMoveUp_Click
        AddHandler mnuTemplatePageSetDefault.Click, AddressOf mnuTemplatePageSetDefault_Click
        AddHandler mnuTemplatePaste.Click, AddressOf mnuTemplatePaste_Click
    End Sub

End Class

''' <summary>The tan colours of the window's toolbar.</summary>
Public Class TanColorScheme
    Inherits ProfessionalColorTable

    ''' <summary>
    ''' Light end of the gradient. Each channel falls in steps: red 250, 236, 222 (14 each), green
    ''' 245, 227, 210, blue 230, 203, 178.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripGradientBegin() As Color
        Get
            Return Color.FromArgb(250, 245, 230)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientMiddle() As Color
        Get
            Return Color.FromArgb(236, 227, 203)
        End Get
    End Property

    Public Overrides ReadOnly Property ToolStripGradientEnd() As Color
        Get
            Return Color.FromArgb(222, 210, 178)
        End Get
    End Property

    ''' <summary>
    ''' Border is darker in every channel than the gradient's end (190, 176, 140 against 222, 210,
    ''' 178), so the strip's outline stays visible against its own fill.
    ''' </summary>
    Public Overrides ReadOnly Property ToolStripBorder() As Color
        Get
            Return Color.FromArgb(190, 176, 140)
        End Get
    End Property
End Class
