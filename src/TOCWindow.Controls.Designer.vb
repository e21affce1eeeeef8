Partial Class TOCWindow

    ''' <summary>
    ''' Required by the Windows Form Designer
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Private WithEvents mnuPageLayouts As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuCopyPageLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPastePageLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRemovePageLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRenamePageLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuMovePageLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuMovePageLayoutUp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuMovePageLayoutDown As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuMovePageLayoutTop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuMovePageLayoutBottom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPageLayoutActivate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayouts As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuNewSection As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutSpace1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuRenameBookLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutMove As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutMoveUp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutMoveDown As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutMoveTop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutMoveBottom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutSpace2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuBookLayoutCopy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutPaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRemoveBookLayout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutSpace3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuBookLayoutProperties As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSection As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRenameSection As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionMove As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionMoveUp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionMoveDown As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionMoveTop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionMoveBottom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionSpace2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuSectionCopy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionPaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRemoveSection As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionSpace3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuSectionProperties As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionSpace4 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuBookLayoutProOnly As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRenameTemplate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateMove As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateMoveUp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateMoveDown As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateMoveTop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateMoveBottom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateSpace As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuTemplateCopy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplatePaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuRemoveTemplate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplateSpace2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuTemplateProOnly As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplatePage As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTemplatePageSetDefault As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesLayouts As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuNewSeriesTemplate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesLayoutsSpace1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuSeriesLayoutsPaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateActivate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateRename As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateMove As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateMoveUp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateMoveDown As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateMoveTop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateMoveBottom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateSpace As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuSeriesTemplateCopy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplatePaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesTemplateRemove As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesLayoutPage As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSeriesLayoutPageSetDefault As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuBookLayoutsSpace As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuBookLayoutsAdvancedProOnly As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionNewTemplate As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuSectionSpace1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuHideShowPages As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPageLayoutsSpace1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuPageLayoutsPaste As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuPageLayoutsSpace2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuPageLayoutsSpace3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuShowToolbar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuDragDrop As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuDragDropSpace1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents mnuDragDropCopy As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuDragDropMove As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuDragDropCancel As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mnuTreeViewContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tvwLayouts As System.Windows.Forms.TreeView
    Friend WithEvents tsbtnRefreshTOC As System.Windows.Forms.ToolStripButton

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnOptions As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnSelriNexElements As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnRefreshLayout As System.Windows.Forms.ToolStripButton
    Public WithEvents PanelSelriNexElements As System.Windows.Forms.Panel
    Public WithEvents ButtonRefresh As System.Windows.Forms.Button
    Public WithEvents DataGridElementList As System.Windows.Forms.DataGridView
    Public WithEvents ButtonDeletePropertiess As System.Windows.Forms.Button
    Public WithEvents ButtonEditProperties As System.Windows.Forms.Button
    Public WithEvents ButtonFlash As System.Windows.Forms.Button
    Private WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn

    'NOTE: The following procedure is required by the windows Form Designer
    'It can be modified using the windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TOCWindow))
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuPageLayouts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewPageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageLayoutsSpace1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPageLayoutsPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageLayoutsSpace2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHideShowPages = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageLayoutsSpace3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuShowToolbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageLayoutActivate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenamePageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovePageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovePageLayoutUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovePageLayoutDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovePageLayoutTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMovePageLayoutBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPageLayoutSpace = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCopyPageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPastePageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemovePageLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesLayouts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewSeriesTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesLayoutsSpace1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSeriesLayoutsPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateActivate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateMoveTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateMoveBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateSpace = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSeriesTemplateCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplatePaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesTemplateRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesLayoutPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeriesLayoutPageSetDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayouts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewBookLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutsSpace = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBookLayoutsAdvancedProOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNewSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutSpace1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRenameBookLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutMoveTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutMoveBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutSpace2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBookLayoutCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemoveBookLayout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBookLayoutSpace3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBookLayoutProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionNewTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionSpace1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRenameSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionMoveTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionMoveBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionSpace2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSectionCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemoveSection = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionSpace3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSectionProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSectionSpace4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBookLayoutProOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuActivateTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRenameTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateMoveUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateMoveDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateMoveTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateMoveBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateSpace = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTemplateCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplatePaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemoveTemplate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplateSpace2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTemplateProOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplatePage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTemplatePageSetDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDragDrop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDragDropCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDragDropMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDragDropSpace1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDragDropCancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuTreeViewContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tvwLayouts = New System.Windows.Forms.TreeView()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnRefreshTOC = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnRefreshLayout = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnPreview = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnSelriNexElements = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnOptions = New System.Windows.Forms.ToolStripButton()
        Me.PanelSelriNexElements = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.ButtonDeletePropertiess = New System.Windows.Forms.Button()
        Me.ButtonEditProperties = New System.Windows.Forms.Button()
        Me.ButtonFlash = New System.Windows.Forms.Button()
        Me.ButtonRefresh = New System.Windows.Forms.Button()
        Me.DataGridElementList = New System.Windows.Forms.DataGridView()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1.SuspendLayout()
        Me.mnuTreeViewContextMenu.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.PanelSelriNexElements.SuspendLayout()
        CType(Me.DataGridElementList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Dock = System.Windows.Forms.DockStyle.None
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPageLayouts, Me.mnuPageLayout, Me.mnuSeriesLayouts, Me.mnuSeriesTemplate, Me.mnuSeriesLayoutPage, Me.mnuBookLayouts, Me.mnuBookLayout, Me.mnuSection, Me.mnuTemplate, Me.mnuTemplatePage, Me.mnuDragDrop})
        Me.MainMenu1.Location = New System.Drawing.Point(22, 33)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(949, 24)
        Me.MainMenu1.TabIndex = 5
        Me.MainMenu1.Visible = False
        '
        'mnuPageLayouts
        '
        Me.mnuPageLayouts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewPageLayout, Me.mnuPageLayoutsSpace1, Me.mnuPageLayoutsPaste, Me.mnuPageLayoutsSpace2, Me.mnuHideShowPages, Me.mnuPageLayoutsSpace3, Me.mnuShowToolbar})
        Me.mnuPageLayouts.Name = "mnuPageLayouts"
        Me.mnuPageLayouts.Size = New System.Drawing.Size(84, 20)
        Me.mnuPageLayouts.Text = "Page Layouts"
        '
        'mnuNewPageLayout
        '
        Me.mnuNewPageLayout.Name = "mnuNewPageLayout"
        Me.mnuNewPageLayout.Size = New System.Drawing.Size(247, 22)
        Me.mnuNewPageLayout.Text = "New Page Layout"
        '
        'mnuPageLayoutsSpace1
        '
        Me.mnuPageLayoutsSpace1.Name = "mnuPageLayoutsSpace1"
        Me.mnuPageLayoutsSpace1.Size = New System.Drawing.Size(244, 6)
        '
        'mnuPageLayoutsPaste
        '
        Me.mnuPageLayoutsPaste.Name = "mnuPageLayoutsPaste"
        Me.mnuPageLayoutsPaste.Size = New System.Drawing.Size(247, 22)
        Me.mnuPageLayoutsPaste.Text = "Paste"
        '
        'mnuPageLayoutsSpace2
        '
        Me.mnuPageLayoutsSpace2.Name = "mnuPageLayoutsSpace2"
        Me.mnuPageLayoutsSpace2.Size = New System.Drawing.Size(244, 6)
        '
        'mnuHideShowPages
        '
        Me.mnuHideShowPages.Name = "mnuHideShowPages"
        Me.mnuHideShowPages.Size = New System.Drawing.Size(247, 22)
        Me.mnuHideShowPages.Text = "Hide/Show Series and Book Pages"
        '
        'mnuPageLayoutsSpace3
        '
        Me.mnuPageLayoutsSpace3.Name = "mnuPageLayoutsSpace3"
        Me.mnuPageLayoutsSpace3.Size = New System.Drawing.Size(244, 6)
        '
        'mnuShowToolbar
        '
        Me.mnuShowToolbar.Name = "mnuShowToolbar"
        Me.mnuShowToolbar.Size = New System.Drawing.Size(247, 22)
        Me.mnuShowToolbar.Text = "Show Layout Manager Toolbar..."
        '
        'mnuPageLayout
        '
        Me.mnuPageLayout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPageLayoutActivate, Me.mnuRenamePageLayout, Me.mnuMovePageLayout, Me.mnuPageLayoutSpace, Me.mnuCopyPageLayout, Me.mnuPastePageLayout, Me.mnuRemovePageLayout})
        Me.mnuPageLayout.Name = "mnuPageLayout"
        Me.mnuPageLayout.Size = New System.Drawing.Size(79, 20)
        Me.mnuPageLayout.Text = "Page Layout"
        '
        'mnuPageLayoutActivate
        '
        Me.mnuPageLayoutActivate.Name = "mnuPageLayoutActivate"
        Me.mnuPageLayoutActivate.Size = New System.Drawing.Size(136, 22)
        Me.mnuPageLayoutActivate.Text = "Activate"
        '
        'mnuRenamePageLayout
        '
        Me.mnuRenamePageLayout.Name = "mnuRenamePageLayout"
        Me.mnuRenamePageLayout.Size = New System.Drawing.Size(136, 22)
        Me.mnuRenamePageLayout.Text = "Rename..."
        '
        'mnuMovePageLayout
        '
        Me.mnuMovePageLayout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMovePageLayoutUp, Me.mnuMovePageLayoutDown, Me.mnuMovePageLayoutTop, Me.mnuMovePageLayoutBottom})
        Me.mnuMovePageLayout.Name = "mnuMovePageLayout"
        Me.mnuMovePageLayout.Size = New System.Drawing.Size(136, 22)
        Me.mnuMovePageLayout.Text = "Order"
        '
        'mnuMovePageLayoutUp
        '
        Me.mnuMovePageLayoutUp.Name = "mnuMovePageLayoutUp"
        Me.mnuMovePageLayoutUp.Size = New System.Drawing.Size(134, 22)
        Me.mnuMovePageLayoutUp.Text = "Up"
        '
        'mnuMovePageLayoutDown
        '
        Me.mnuMovePageLayoutDown.Name = "mnuMovePageLayoutDown"
        Me.mnuMovePageLayoutDown.Size = New System.Drawing.Size(134, 22)
        Me.mnuMovePageLayoutDown.Text = "Down"
        '
        'mnuMovePageLayoutTop
        '
        Me.mnuMovePageLayoutTop.Name = "mnuMovePageLayoutTop"
        Me.mnuMovePageLayoutTop.Size = New System.Drawing.Size(134, 22)
        Me.mnuMovePageLayoutTop.Text = "To Top"
        '
        'mnuMovePageLayoutBottom
        '
        Me.mnuMovePageLayoutBottom.Name = "mnuMovePageLayoutBottom"
        Me.mnuMovePageLayoutBottom.Size = New System.Drawing.Size(134, 22)
        Me.mnuMovePageLayoutBottom.Text = "To Bottom"
        '
        'mnuPageLayoutSpace
        '
        Me.mnuPageLayoutSpace.Name = "mnuPageLayoutSpace"
        Me.mnuPageLayoutSpace.Size = New System.Drawing.Size(133, 6)
        '
        'mnuCopyPageLayout
        '
        Me.mnuCopyPageLayout.Name = "mnuCopyPageLayout"
        Me.mnuCopyPageLayout.Size = New System.Drawing.Size(136, 22)
        Me.mnuCopyPageLayout.Text = "Copy"
        '
        'mnuPastePageLayout
        '
        Me.mnuPastePageLayout.Name = "mnuPastePageLayout"
        Me.mnuPastePageLayout.Size = New System.Drawing.Size(136, 22)
        Me.mnuPastePageLayout.Text = "Paste"
        '
        'mnuRemovePageLayout
        '
        Me.mnuRemovePageLayout.Name = "mnuRemovePageLayout"
        Me.mnuRemovePageLayout.Size = New System.Drawing.Size(136, 22)
        Me.mnuRemovePageLayout.Text = "Remove..."
        '
        'mnuSeriesLayouts
        '
        Me.mnuSeriesLayouts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewSeriesTemplate, Me.mnuSeriesLayoutsSpace1, Me.mnuSeriesLayoutsPaste})
        Me.mnuSeriesLayouts.Name = "mnuSeriesLayouts"
        Me.mnuSeriesLayouts.Size = New System.Drawing.Size(89, 20)
        Me.mnuSeriesLayouts.Text = "Series Layouts"
        '
        'mnuNewSeriesTemplate
        '
        Me.mnuNewSeriesTemplate.Name = "mnuNewSeriesTemplate"
        Me.mnuNewSeriesTemplate.Size = New System.Drawing.Size(185, 22)
        Me.mnuNewSeriesTemplate.Text = "New Series Template"
        '
        'mnuSeriesLayoutsSpace1
        '
        Me.mnuSeriesLayoutsSpace1.Name = "mnuSeriesLayoutsSpace1"
        Me.mnuSeriesLayoutsSpace1.Size = New System.Drawing.Size(182, 6)
        '
        'mnuSeriesLayoutsPaste
        '
        Me.mnuSeriesLayoutsPaste.Name = "mnuSeriesLayoutsPaste"
        Me.mnuSeriesLayoutsPaste.Size = New System.Drawing.Size(185, 22)
        Me.mnuSeriesLayoutsPaste.Text = "Paste"
        '
        'mnuSeriesTemplate
        '
        Me.mnuSeriesTemplate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSeriesTemplateActivate, Me.mnuSeriesTemplateRename, Me.mnuSeriesTemplateMove, Me.mnuSeriesTemplateSpace, Me.mnuSeriesTemplateCopy, Me.mnuSeriesTemplatePaste, Me.mnuSeriesTemplateRemove})
        Me.mnuSeriesTemplate.Name = "mnuSeriesTemplate"
        Me.mnuSeriesTemplate.Size = New System.Drawing.Size(95, 20)
        Me.mnuSeriesTemplate.Text = "Series Template"
        '
        'mnuSeriesTemplateActivate
        '
        Me.mnuSeriesTemplateActivate.Name = "mnuSeriesTemplateActivate"
        Me.mnuSeriesTemplateActivate.Size = New System.Drawing.Size(136, 22)
        Me.mnuSeriesTemplateActivate.Text = "Activate"
        '
        'mnuSeriesTemplateRename
        '
        Me.mnuSeriesTemplateRename.Name = "mnuSeriesTemplateRename"
        Me.mnuSeriesTemplateRename.Size = New System.Drawing.Size(136, 22)
        Me.mnuSeriesTemplateRename.Text = "Rename..."
        '
        'mnuSeriesTemplateMove
        '
        Me.mnuSeriesTemplateMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSeriesTemplateMoveUp, Me.mnuSeriesTemplateMoveDown, Me.mnuSeriesTemplateMoveTop, Me.mnuSeriesTemplateMoveBottom})
        Me.mnuSeriesTemplateMove.Name = "mnuSeriesTemplateMove"
        Me.mnuSeriesTemplateMove.Size = New System.Drawing.Size(136, 22)
        Me.mnuSeriesTemplateMove.Text = "Order"
        '
        'mnuSeriesTemplateMoveUp
        '
        Me.mnuSeriesTemplateMoveUp.Name = "mnuSeriesTemplateMoveUp"
        Me.mnuSeriesTemplateMoveUp.Size = New System.Drawing.Size(134, 22)
        Me.mnuSeriesTemplateMoveUp.Text = "Up"
        '
        'mnuSeriesTemplateMoveDown
        '
        Me.mnuSeriesTemplateMoveDown.Name = "mnuSeriesTemplateMoveDown"
        Me.mnuSeriesTemplateMoveDown.Size = New System.Drawing.Size(134, 22)
        Me.mnuSeriesTemplateMoveDown.Text = "Down"
        '
        'mnuSeriesTemplateMoveTop
        '
        Me.mnuSeriesTemplateMoveTop.Name = "mnuSeriesTemplateMoveTop"
        Me.mnuSeriesTemplateMoveTop.Size = New System.Drawing.Size(134, 22)
        Me.mnuSeriesTemplateMoveTop.Text = "To Top"
        '
        'mnuSeriesTemplateMoveBottom
        '
        Me.mnuSeriesTemplateMoveBottom.Name = "mnuSeriesTemplateMoveBottom"
        Me.mnuSeriesTemplateMoveBottom.Size = New System.Drawing.Size(134, 22)
        Me.mnuSeriesTemplateMoveBottom.Text = "To Bottom"
        '
        'mnuSeriesTemplateSpace
        '
        Me.mnuSeriesTemplateSpace.Name = "mnuSeriesTemplateSpace"
        Me.mnuSeriesTemplateSpace.Size = New System.Drawing.Size(133, 6)
        '
        'mnuSeriesTemplateCopy
        '
        Me.mnuSeriesTemplateCopy.Name = "mnuSeriesTemplateCopy"
        Me.mnuSeriesTemplateCopy.Size = New System.Drawing.Size(136, 22)
        Me.mnuSeriesTemplateCopy.Text = "Copy"
        '
        'mnuSeriesTemplatePaste
        '
        Me.mnuSeriesTemplatePaste.Name = "mnuSeriesTemplatePaste"
        Me.mnuSeriesTemplatePaste.Size = New System.Drawing.Size(136, 22)
        Me.mnuSeriesTemplatePaste.Text = "Paste"
        '
        'mnuSeriesTemplateRemove
        '
        Me.mnuSeriesTemplateRemove.Name = "mnuSeriesTemplateRemove"
        Me.mnuSeriesTemplateRemove.Size = New System.Drawing.Size(136, 22)
        Me.mnuSeriesTemplateRemove.Text = "Remove..."
        '
        'mnuSeriesLayoutPage
        '
        Me.mnuSeriesLayoutPage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSeriesLayoutPageSetDefault})
        Me.mnuSeriesLayoutPage.Name = "mnuSeriesLayoutPage"
        Me.mnuSeriesLayoutPage.Size = New System.Drawing.Size(111, 20)
        Me.mnuSeriesLayoutPage.Text = "Series Layout Page"
        '
        'mnuSeriesLayoutPageSetDefault
        '
        Me.mnuSeriesLayoutPageSetDefault.Name = "mnuSeriesLayoutPageSetDefault"
        Me.mnuSeriesLayoutPageSetDefault.Size = New System.Drawing.Size(146, 22)
        Me.mnuSeriesLayoutPageSetDefault.Text = "Display Page"
        '
        'mnuBookLayouts
        '
        Me.mnuBookLayouts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewBookLayout, Me.mnuBookLayoutsSpace, Me.mnuBookLayoutsAdvancedProOnly})
        Me.mnuBookLayouts.Name = "mnuBookLayouts"
        Me.mnuBookLayouts.Size = New System.Drawing.Size(83, 20)
        Me.mnuBookLayouts.Text = "Book Layouts"
        '
        'mnuNewBookLayout
        '
        Me.mnuNewBookLayout.Name = "mnuNewBookLayout"
        Me.mnuNewBookLayout.Size = New System.Drawing.Size(264, 22)
        Me.mnuNewBookLayout.Text = "New Book Layout *"
        '
        'mnuBookLayoutsSpace
        '
        Me.mnuBookLayoutsSpace.Name = "mnuBookLayoutsSpace"
        Me.mnuBookLayoutsSpace.Size = New System.Drawing.Size(261, 6)
        '
        'mnuBookLayoutsAdvancedProOnly
        '
        Me.mnuBookLayoutsAdvancedProOnly.Name = "mnuBookLayoutsAdvancedProOnly"
        Me.mnuBookLayoutsAdvancedProOnly.Size = New System.Drawing.Size(264, 22)
        Me.mnuBookLayoutsAdvancedProOnly.Text = "  * Advanced or Pro License Required"
        '
        'mnuBookLayout
        '
        Me.mnuBookLayout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewSection, Me.mnuBookLayoutSpace1, Me.mnuRenameBookLayout, Me.mnuBookLayoutMove, Me.mnuBookLayoutSpace2, Me.mnuBookLayoutCopy, Me.mnuBookLayoutPaste, Me.mnuRemoveBookLayout, Me.mnuBookLayoutSpace3, Me.mnuBookLayoutProperties})
        Me.mnuBookLayout.Name = "mnuBookLayout"
        Me.mnuBookLayout.Size = New System.Drawing.Size(78, 20)
        Me.mnuBookLayout.Text = "Book Layout"
        '
        'mnuNewSection
        '
        Me.mnuNewSection.Name = "mnuNewSection"
        Me.mnuNewSection.Size = New System.Drawing.Size(172, 22)
        Me.mnuNewSection.Text = "New Section"
        '
        'mnuBookLayoutSpace1
        '
        Me.mnuBookLayoutSpace1.Name = "mnuBookLayoutSpace1"
        Me.mnuBookLayoutSpace1.Size = New System.Drawing.Size(169, 6)
        '
        'mnuRenameBookLayout
        '
        Me.mnuRenameBookLayout.Name = "mnuRenameBookLayout"
        Me.mnuRenameBookLayout.Size = New System.Drawing.Size(172, 22)
        Me.mnuRenameBookLayout.Text = "Rename..."
        '
        'mnuBookLayoutMove
        '
        Me.mnuBookLayoutMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBookLayoutMoveUp, Me.mnuBookLayoutMoveDown, Me.mnuBookLayoutMoveTop, Me.mnuBookLayoutMoveBottom})
        Me.mnuBookLayoutMove.Name = "mnuBookLayoutMove"
        Me.mnuBookLayoutMove.Size = New System.Drawing.Size(172, 22)
        Me.mnuBookLayoutMove.Text = "Order"
        '
        'mnuBookLayoutMoveUp
        '
        Me.mnuBookLayoutMoveUp.Name = "mnuBookLayoutMoveUp"
        Me.mnuBookLayoutMoveUp.Size = New System.Drawing.Size(134, 22)
        Me.mnuBookLayoutMoveUp.Text = "Up"
        '
        'mnuBookLayoutMoveDown
        '
        Me.mnuBookLayoutMoveDown.Name = "mnuBookLayoutMoveDown"
        Me.mnuBookLayoutMoveDown.Size = New System.Drawing.Size(134, 22)
        Me.mnuBookLayoutMoveDown.Text = "Down"
        '
        'mnuBookLayoutMoveTop
        '
        Me.mnuBookLayoutMoveTop.Name = "mnuBookLayoutMoveTop"
        Me.mnuBookLayoutMoveTop.Size = New System.Drawing.Size(134, 22)
        Me.mnuBookLayoutMoveTop.Text = "To Top"
        '
        'mnuBookLayoutMoveBottom
        '
        Me.mnuBookLayoutMoveBottom.Name = "mnuBookLayoutMoveBottom"
        Me.mnuBookLayoutMoveBottom.Size = New System.Drawing.Size(134, 22)
        Me.mnuBookLayoutMoveBottom.Text = "To Bottom"
        '
        'mnuBookLayoutSpace2
        '
        Me.mnuBookLayoutSpace2.Name = "mnuBookLayoutSpace2"
        Me.mnuBookLayoutSpace2.Size = New System.Drawing.Size(169, 6)
        '
        'mnuBookLayoutCopy
        '
        Me.mnuBookLayoutCopy.Name = "mnuBookLayoutCopy"
        Me.mnuBookLayoutCopy.Size = New System.Drawing.Size(172, 22)
        Me.mnuBookLayoutCopy.Text = "Copy"
        Me.mnuBookLayoutCopy.Visible = False
        '
        'mnuBookLayoutPaste
        '
        Me.mnuBookLayoutPaste.Name = "mnuBookLayoutPaste"
        Me.mnuBookLayoutPaste.Size = New System.Drawing.Size(172, 22)
        Me.mnuBookLayoutPaste.Text = "Paste"
        Me.mnuBookLayoutPaste.Visible = False
        '
        'mnuRemoveBookLayout
        '
        Me.mnuRemoveBookLayout.Name = "mnuRemoveBookLayout"
        Me.mnuRemoveBookLayout.Size = New System.Drawing.Size(172, 22)
        Me.mnuRemoveBookLayout.Text = "Remove..."
        '
        'mnuBookLayoutSpace3
        '
        Me.mnuBookLayoutSpace3.Name = "mnuBookLayoutSpace3"
        Me.mnuBookLayoutSpace3.Size = New System.Drawing.Size(169, 6)
        Me.mnuBookLayoutSpace3.Visible = False
        '
        'mnuBookLayoutProperties
        '
        Me.mnuBookLayoutProperties.Name = "mnuBookLayoutProperties"
        Me.mnuBookLayoutProperties.Size = New System.Drawing.Size(172, 22)
        Me.mnuBookLayoutProperties.Text = "Book Properties..."
        Me.mnuBookLayoutProperties.Visible = False
        '
        'mnuSection
        '
        Me.mnuSection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSectionNewTemplate, Me.mnuSectionSpace1, Me.mnuRenameSection, Me.mnuSectionMove, Me.mnuSectionSpace2, Me.mnuSectionCopy, Me.mnuSectionPaste, Me.mnuRemoveSection, Me.mnuSectionSpace3, Me.mnuSectionProperties, Me.mnuSectionSpace4, Me.mnuBookLayoutProOnly})
        Me.mnuSection.Name = "mnuSection"
        Me.mnuSection.Size = New System.Drawing.Size(54, 20)
        Me.mnuSection.Text = "Section"
        '
        'mnuSectionNewTemplate
        '
        Me.mnuSectionNewTemplate.Name = "mnuSectionNewTemplate"
        Me.mnuSectionNewTemplate.Size = New System.Drawing.Size(304, 22)
        Me.mnuSectionNewTemplate.Text = "New Template *"
        '
        'mnuSectionSpace1
        '
        Me.mnuSectionSpace1.Name = "mnuSectionSpace1"
        Me.mnuSectionSpace1.Size = New System.Drawing.Size(301, 6)
        '
        'mnuRenameSection
        '
        Me.mnuRenameSection.Name = "mnuRenameSection"
        Me.mnuRenameSection.Size = New System.Drawing.Size(304, 22)
        Me.mnuRenameSection.Text = "Rename..."
        '
        'mnuSectionMove
        '
        Me.mnuSectionMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSectionMoveUp, Me.mnuSectionMoveDown, Me.mnuSectionMoveTop, Me.mnuSectionMoveBottom})
        Me.mnuSectionMove.Name = "mnuSectionMove"
        Me.mnuSectionMove.Size = New System.Drawing.Size(304, 22)
        Me.mnuSectionMove.Text = "Order"
        '
        'mnuSectionMoveUp
        '
        Me.mnuSectionMoveUp.Name = "mnuSectionMoveUp"
        Me.mnuSectionMoveUp.Size = New System.Drawing.Size(134, 22)
        Me.mnuSectionMoveUp.Text = "Up"
        '
        'mnuSectionMoveDown
        '
        Me.mnuSectionMoveDown.Name = "mnuSectionMoveDown"
        Me.mnuSectionMoveDown.Size = New System.Drawing.Size(134, 22)
        Me.mnuSectionMoveDown.Text = "Down"
        '
        'mnuSectionMoveTop
        '
        Me.mnuSectionMoveTop.Name = "mnuSectionMoveTop"
        Me.mnuSectionMoveTop.Size = New System.Drawing.Size(134, 22)
        Me.mnuSectionMoveTop.Text = "To Top"
        '
        'mnuSectionMoveBottom
        '
        Me.mnuSectionMoveBottom.Name = "mnuSectionMoveBottom"
        Me.mnuSectionMoveBottom.Size = New System.Drawing.Size(134, 22)
        Me.mnuSectionMoveBottom.Text = "To Bottom"
        '
        'mnuSectionSpace2
        '
        Me.mnuSectionSpace2.Name = "mnuSectionSpace2"
        Me.mnuSectionSpace2.Size = New System.Drawing.Size(301, 6)
        '
        'mnuSectionCopy
        '
        Me.mnuSectionCopy.Name = "mnuSectionCopy"
        Me.mnuSectionCopy.Size = New System.Drawing.Size(304, 22)
        Me.mnuSectionCopy.Text = "Copy"
        Me.mnuSectionCopy.Visible = False
        '
        'mnuSectionPaste
        '
        Me.mnuSectionPaste.Name = "mnuSectionPaste"
        Me.mnuSectionPaste.Size = New System.Drawing.Size(304, 22)
        Me.mnuSectionPaste.Text = "Paste*"
        '
        'mnuRemoveSection
        '
        Me.mnuRemoveSection.Name = "mnuRemoveSection"
        Me.mnuRemoveSection.Size = New System.Drawing.Size(304, 22)
        Me.mnuRemoveSection.Text = "Remove Section..."
        '
        'mnuSectionSpace3
        '
        Me.mnuSectionSpace3.Name = "mnuSectionSpace3"
        Me.mnuSectionSpace3.Size = New System.Drawing.Size(301, 6)
        '
        'mnuSectionProperties
        '
        Me.mnuSectionProperties.Name = "mnuSectionProperties"
        Me.mnuSectionProperties.Size = New System.Drawing.Size(304, 22)
        Me.mnuSectionProperties.Text = "Section Properties..."
        '
        'mnuSectionSpace4
        '
        Me.mnuSectionSpace4.Name = "mnuSectionSpace4"
        Me.mnuSectionSpace4.Size = New System.Drawing.Size(301, 6)
        '
        'mnuBookLayoutProOnly
        '
        Me.mnuBookLayoutProOnly.Name = "mnuBookLayoutProOnly"
        Me.mnuBookLayoutProOnly.Size = New System.Drawing.Size(304, 22)
        Me.mnuBookLayoutProOnly.Text = "* Pro License Required For Multiple Templates"
        '
        'mnuTemplate
        '
        Me.mnuTemplate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuActivateTemplate, Me.mnuRenameTemplate, Me.mnuTemplateMove, Me.mnuTemplateSpace, Me.mnuTemplateCopy, Me.mnuTemplatePaste, Me.mnuRemoveTemplate, Me.mnuTemplateSpace2, Me.mnuTemplateProOnly})
        Me.mnuTemplate.Name = "mnuTemplate"
        Me.mnuTemplate.Size = New System.Drawing.Size(63, 20)
        Me.mnuTemplate.Text = "Template"
        '
        'mnuActivateTemplate
        '
        Me.mnuActivateTemplate.Name = "mnuActivateTemplate"
        Me.mnuActivateTemplate.Size = New System.Drawing.Size(304, 22)
        Me.mnuActivateTemplate.Text = "Activate"
        '
        'mnuRenameTemplate
        '
        Me.mnuRenameTemplate.Name = "mnuRenameTemplate"
        Me.mnuRenameTemplate.Size = New System.Drawing.Size(304, 22)
        Me.mnuRenameTemplate.Text = "Rename..."
        '
        'mnuTemplateMove
        '
        Me.mnuTemplateMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTemplateMoveUp, Me.mnuTemplateMoveDown, Me.mnuTemplateMoveTop, Me.mnuTemplateMoveBottom})
        Me.mnuTemplateMove.Name = "mnuTemplateMove"
        Me.mnuTemplateMove.Size = New System.Drawing.Size(304, 22)
        Me.mnuTemplateMove.Text = "Order"
        '
        'mnuTemplateMoveUp
        '
        Me.mnuTemplateMoveUp.Name = "mnuTemplateMoveUp"
        Me.mnuTemplateMoveUp.Size = New System.Drawing.Size(134, 22)
        Me.mnuTemplateMoveUp.Text = "Up"
        '
        'mnuTemplateMoveDown
        '
        Me.mnuTemplateMoveDown.Name = "mnuTemplateMoveDown"
        Me.mnuTemplateMoveDown.Size = New System.Drawing.Size(134, 22)
        Me.mnuTemplateMoveDown.Text = "Down"
        '
        'mnuTemplateMoveTop
        '
        Me.mnuTemplateMoveTop.Name = "mnuTemplateMoveTop"
        Me.mnuTemplateMoveTop.Size = New System.Drawing.Size(134, 22)
        Me.mnuTemplateMoveTop.Text = "To Top"
        '
        'mnuTemplateMoveBottom
        '
        Me.mnuTemplateMoveBottom.Name = "mnuTemplateMoveBottom"
        Me.mnuTemplateMoveBottom.Size = New System.Drawing.Size(134, 22)
        Me.mnuTemplateMoveBottom.Text = "To Bottom"
        '
        'mnuTemplateSpace
        '
        Me.mnuTemplateSpace.Name = "mnuTemplateSpace"
        Me.mnuTemplateSpace.Size = New System.Drawing.Size(301, 6)
        '
        'mnuTemplateCopy
        '
        Me.mnuTemplateCopy.Name = "mnuTemplateCopy"
        Me.mnuTemplateCopy.Size = New System.Drawing.Size(304, 22)
        Me.mnuTemplateCopy.Text = "Copy"
        '
        'mnuTemplatePaste
        '
        Me.mnuTemplatePaste.Name = "mnuTemplatePaste"
        Me.mnuTemplatePaste.Size = New System.Drawing.Size(304, 22)
        Me.mnuTemplatePaste.Text = "Paste*"
        '
        'mnuRemoveTemplate
        '
        Me.mnuRemoveTemplate.Name = "mnuRemoveTemplate"
        Me.mnuRemoveTemplate.Size = New System.Drawing.Size(304, 22)
        Me.mnuRemoveTemplate.Text = "Remove..."
        '
        'mnuTemplateSpace2
        '
        Me.mnuTemplateSpace2.Name = "mnuTemplateSpace2"
        Me.mnuTemplateSpace2.Size = New System.Drawing.Size(301, 6)
        '
        'mnuTemplateProOnly
        '
        Me.mnuTemplateProOnly.Name = "mnuTemplateProOnly"
        Me.mnuTemplateProOnly.Size = New System.Drawing.Size(304, 22)
        Me.mnuTemplateProOnly.Text = "* Pro License Required For Multiple Templates"
        '
        'mnuTemplatePage
        '
        Me.mnuTemplatePage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTemplatePageSetDefault})
        Me.mnuTemplatePage.Name = "mnuTemplatePage"
        Me.mnuTemplatePage.Size = New System.Drawing.Size(90, 20)
        Me.mnuTemplatePage.Text = "Template Page"
        '
        'mnuTemplatePageSetDefault
        '
        Me.mnuTemplatePageSetDefault.Name = "mnuTemplatePageSetDefault"
        Me.mnuTemplatePageSetDefault.Size = New System.Drawing.Size(146, 22)
        Me.mnuTemplatePageSetDefault.Text = "Display Page"
        '
        'mnuDragDrop
        '
        Me.mnuDragDrop.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDragDropCopy, Me.mnuDragDropMove, Me.mnuDragDropSpace1, Me.mnuDragDropCancel})
        Me.mnuDragDrop.Name = "mnuDragDrop"
        Me.mnuDragDrop.Size = New System.Drawing.Size(115, 20)
        Me.mnuDragDrop.Text = "ToolStripMenuItem1"
        '
        'mnuDragDropCopy
        '
        Me.mnuDragDropCopy.Name = "mnuDragDropCopy"
        Me.mnuDragDropCopy.Size = New System.Drawing.Size(137, 22)
        Me.mnuDragDropCopy.Text = "Copy Here"
        '
        'mnuDragDropMove
        '
        Me.mnuDragDropMove.Name = "mnuDragDropMove"
        Me.mnuDragDropMove.Size = New System.Drawing.Size(137, 22)
        Me.mnuDragDropMove.Text = "Move Here"
        '
        'mnuDragDropSpace1
        '
        Me.mnuDragDropSpace1.Name = "mnuDragDropSpace1"
        Me.mnuDragDropSpace1.Size = New System.Drawing.Size(134, 6)
        '
        'mnuDragDropCancel
        '
        Me.mnuDragDropCancel.Name = "mnuDragDropCancel"
        Me.mnuDragDropCancel.Size = New System.Drawing.Size(137, 22)
        Me.mnuDragDropCancel.Text = "Cancel"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList1.Images.SetKeyName(0, "Spacer")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        '
        'mnuTreeViewContextMenu
        '
        Me.mnuTreeViewContextMenu.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.mnuTreeViewContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1})
        Me.mnuTreeViewContextMenu.Name = "ContextMenuStrip1"
        Me.mnuTreeViewContextMenu.Size = New System.Drawing.Size(61, 10)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(57, 6)
        '
        'tvwLayouts
        '
        Me.tvwLayouts.AllowDrop = True
        Me.tvwLayouts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwLayouts.ImageIndex = 0
        Me.tvwLayouts.ImageList = Me.ImageList1
        Me.tvwLayouts.Indent = 19
        Me.tvwLayouts.ItemHeight = 19
        Me.tvwLayouts.LabelEdit = True
        Me.tvwLayouts.Location = New System.Drawing.Point(0, 25)
        Me.tvwLayouts.Name = "tvwLayouts"
        Me.tvwLayouts.SelectedImageIndex = 0
        Me.tvwLayouts.Size = New System.Drawing.Size(206, 222)
        Me.tvwLayouts.TabIndex = 7
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator3, Me.tsbtnRefreshTOC, Me.tsbtnRefreshLayout, Me.tsbtnPreview, Me.ToolStripSeparator2, Me.tsbtnSelriNexElements, Me.tsbtnOptions})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(206, 25)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.ForeColor = System.Drawing.SystemColors.Control
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnRefreshTOC
        '
        Me.tsbtnRefreshTOC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnRefreshTOC.Image = CType(resources.GetObject("tsbtnRefreshTOC.Image"), System.Drawing.Image)
        Me.tsbtnRefreshTOC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnRefreshTOC.Name = "tsbtnRefreshTOC"
        Me.tsbtnRefreshTOC.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnRefreshTOC.Text = "Refresh Table of Contents"
        Me.tsbtnRefreshTOC.ToolTipText = "Refresh Table of Contents"
        '
        'tsbtnRefreshLayout
        '
        Me.tsbtnRefreshLayout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnRefreshLayout.Image = CType(resources.GetObject("tsbtnRefreshLayout.Image"), System.Drawing.Image)
        Me.tsbtnRefreshLayout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnRefreshLayout.Name = "tsbtnRefreshLayout"
        Me.tsbtnRefreshLayout.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnRefreshLayout.Text = "Refresh Layout"
        Me.tsbtnRefreshLayout.ToolTipText = "Refresh Layout"
        '
        'tsbtnPreview
        '
        Me.tsbtnPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnPreview.Image = CType(resources.GetObject("tsbtnPreview.Image"), System.Drawing.Image)
        Me.tsbtnPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnPreview.Name = "tsbtnPreview"
        Me.tsbtnPreview.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnPreview.Text = "Preview Pages"
        Me.tsbtnPreview.ToolTipText = "Preview Pages..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnSelriNexElements
        '
        Me.tsbtnSelriNexElements.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnSelriNexElements.Image = CType(resources.GetObject("tsbtnSelriNexElements.Image"), System.Drawing.Image)
        Me.tsbtnSelriNexElements.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnSelriNexElements.Name = "tsbtnSelriNexElements"
        Me.tsbtnSelriNexElements.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnSelriNexElements.Text = "SelriNex Elements"
        Me.tsbtnSelriNexElements.ToolTipText = "Hide/Show SelriNex Elements on Layout"
        '
        'tsbtnOptions
        '
        Me.tsbtnOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnOptions.Image = CType(resources.GetObject("tsbtnOptions.Image"), System.Drawing.Image)
        Me.tsbtnOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnOptions.Name = "tsbtnOptions"
        Me.tsbtnOptions.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnOptions.Text = "ToolStripButton4"
        Me.tsbtnOptions.ToolTipText = "Options..."
        '
        'PanelSelriNexElements
        '
        Me.PanelSelriNexElements.BackColor = System.Drawing.Color.Transparent
        Me.PanelSelriNexElements.Controls.Add(Me.lblInfo)
        Me.PanelSelriNexElements.Controls.Add(Me.ButtonDeletePropertiess)
        Me.PanelSelriNexElements.Controls.Add(Me.ButtonEditProperties)
        Me.PanelSelriNexElements.Controls.Add(Me.ButtonFlash)
        Me.PanelSelriNexElements.Controls.Add(Me.ButtonRefresh)
        Me.PanelSelriNexElements.Controls.Add(Me.DataGridElementList)
        Me.PanelSelriNexElements.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelSelriNexElements.Location = New System.Drawing.Point(0, 247)
        Me.PanelSelriNexElements.Name = "PanelSelriNexElements"
        Me.PanelSelriNexElements.Size = New System.Drawing.Size(206, 153)
        Me.PanelSelriNexElements.TabIndex = 9
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(3, 4)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(138, 13)
        Me.lblInfo.TabIndex = 97
        Me.lblInfo.Text = "SelriNex Layout Elements:"
        '
        'ButtonDeletePropertiess
        '
        Me.ButtonDeletePropertiess.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDeletePropertiess.BackColor = System.Drawing.Color.Transparent
        Me.ButtonDeletePropertiess.Image = CType(resources.GetObject("ButtonDeletePropertiess.Image"), System.Drawing.Image)
        Me.ButtonDeletePropertiess.Location = New System.Drawing.Point(183, 71)
        Me.ButtonDeletePropertiess.Name = "ButtonDeletePropertiess"
        Me.ButtonDeletePropertiess.Size = New System.Drawing.Size(23, 23)
        Me.ButtonDeletePropertiess.TabIndex = 40
        Me.ToolTip1.SetToolTip(Me.ButtonDeletePropertiess, "Delete SelriNex properties from element...")
        Me.ButtonDeletePropertiess.UseVisualStyleBackColor = False
        '
        'ButtonEditProperties
        '
        Me.ButtonEditProperties.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonEditProperties.BackColor = System.Drawing.Color.Transparent
        Me.ButtonEditProperties.Image = CType(resources.GetObject("ButtonEditProperties.Image"), System.Drawing.Image)
        Me.ButtonEditProperties.Location = New System.Drawing.Point(183, 21)
        Me.ButtonEditProperties.Name = "ButtonEditProperties"
        Me.ButtonEditProperties.Size = New System.Drawing.Size(23, 23)
        Me.ButtonEditProperties.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.ButtonEditProperties, "Edit SelriNex properties...")
        Me.ButtonEditProperties.UseVisualStyleBackColor = False
        '
        'ButtonFlash
        '
        Me.ButtonFlash.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFlash.BackColor = System.Drawing.Color.Transparent
        Me.ButtonFlash.Image = CType(resources.GetObject("ButtonFlash.Image"), System.Drawing.Image)
        Me.ButtonFlash.Location = New System.Drawing.Point(183, 46)
        Me.ButtonFlash.Name = "ButtonFlash"
        Me.ButtonFlash.Size = New System.Drawing.Size(23, 23)
        Me.ButtonFlash.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.ButtonFlash, "Flash Element")
        Me.ButtonFlash.UseVisualStyleBackColor = False
        '
        'ButtonRefresh
        '
        Me.ButtonRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonRefresh.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRefresh.Image = CType(resources.GetObject("ButtonRefresh.Image"), System.Drawing.Image)
        Me.ButtonRefresh.Location = New System.Drawing.Point(183, 126)
        Me.ButtonRefresh.Name = "ButtonRefresh"
        Me.ButtonRefresh.Size = New System.Drawing.Size(23, 23)
        Me.ButtonRefresh.TabIndex = 37
        Me.ToolTip1.SetToolTip(Me.ButtonRefresh, "Refresh List")
        Me.ButtonRefresh.UseVisualStyleBackColor = False
        '
        'DataGridElementList
        '
        Me.DataGridElementList.AllowUserToAddRows = False
        Me.DataGridElementList.AllowUserToDeleteRows = False
        Me.DataGridElementList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridElementList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridElementList.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridElementList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridElementList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column6, Me.DataGridViewTextBoxColumn1})
        Me.DataGridElementList.Location = New System.Drawing.Point(4, 21)
        Me.DataGridElementList.Name = "DataGridElementList"
        Me.DataGridElementList.ReadOnly = True
        Me.DataGridElementList.RowHeadersVisible = False
        Me.DataGridElementList.RowHeadersWidth = 15
        Me.DataGridElementList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridElementList.Size = New System.Drawing.Size(177, 127)
        Me.DataGridElementList.TabIndex = 36
        '
        'Column6
        '
        Me.Column6.HeaderText = "Element Name"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "SelriNex Type"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TOCWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tvwLayouts)
        Me.Controls.Add(Me.PanelSelriNexElements)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Name = "TOCWindow"
        Me.Size = New System.Drawing.Size(206, 400)
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.mnuTreeViewContextMenu.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.PanelSelriNexElements.ResumeLayout(False)
        Me.PanelSelriNexElements.PerformLayout()
        CType(Me.DataGridElementList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
