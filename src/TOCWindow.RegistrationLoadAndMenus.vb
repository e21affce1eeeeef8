' Provides the ArcGIS dockable window that lists page layouts, series layouts and book section
' templates in a tree view, and handles its context-menu commands. At COM registration the class
' records its CLSID in four dockable-window component categories, and it removes the CLSID from
' the same four at unregistration. The host calls OnCreate with the application hook, which stores
' m_application, and the Load handler later reads m_application.Document from it. Load builds the
' manager objects and the defaults for the active node key and page listing. The document handlers
' add a default page layout when all three layout managers are empty, then rebuild the tree, and
' the menu handlers act on m_pCurrentNodeKey or m_pCurrentNode.
Imports System.Windows.Forms

Partial Public Class TOCWindow
    Implements ESRI.ArcGIS.Framework.IDockableWindowDef

    ''' <summary>
    ''' COM registration calls this with the type being registered, and ComVisible(False) keeps it
    ''' off the COM surface; it hands the work to the category registrar below.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' Mirror of RegisterFunction, run when the assembly is unregistered from COM.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are format escapes, so a GUID g becomes the key
        ' "HKEY_CLASSES_ROOT\CLSID\{g}", with literal braces around it as the registry expects.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' The same key is added to each of the four dockable-window categories, so each
        ' application that enumerates one of them can offer this window; removing a line here and
        ' its Unregister twin withdraws it from that category.
        ESRI.ArcGIS.ADF.CATIDs.MxDockableWindows.Register(regKey)
        ESRI.ArcGIS.ADF.CATIDs.GxDockableWindows.Register(regKey)
        ESRI.ArcGIS.ADF.CATIDs.SxDockableWindows.Register(regKey)
        ESRI.ArcGIS.ADF.CATIDs.GMxDockableWindows.Register(regKey)
    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Builds the key exactly as registration does, so unregistration removes the same entries
        ' that were added.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxDockableWindows.Unregister(regKey)
        ESRI.ArcGIS.ADF.CATIDs.GxDockableWindows.Unregister(regKey)
        ESRI.ArcGIS.ADF.CATIDs.SxDockableWindows.Unregister(regKey)
        ESRI.ArcGIS.ADF.CATIDs.GMxDockableWindows.Unregister(regKey)
    End Sub

#End Region

    ''' <summary>
    ''' WithEvents lets this class handle the map document's events; it is assigned in the Load
    ''' handler from the application's document.
    ''' </summary>
    Private WithEvents m_pMxDoc As ESRI.ArcGIS.ArcMapUI.MxDocument
    '===================================================================================================
    'This item is the main TOC Tab item.
    'Here is where I populate the tree view with all my default, DND, and User created templates
    'to show the user what I have and have them preview their created templates and double click
    'a template to start editing them.
    '
    '===================================================================================================

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        System.Windows.Forms.Application.EnableVisualStyles()
        'Replace the default toolstrip renderer with a custom one
        Me.ToolStrip1.Renderer = New ToolStripProfessionalRenderer(New TanColorScheme)
        ' Attached in the constructor, so the handler is in place before the tree's context menu
        ' can first open.
        AddHandler mnuTreeViewContextMenu.Opening, AddressOf TreeViewContextMenu_Opening
        SetUpControlEvents()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Caption
        Get
            Return "Layouts"
        End Get
    End Property
    ''' <summary>
    ''' The host embeds the form through this handle; reading Handle creates the window handle if it
    ''' does not exist yet.
    ''' </summary>
    Public ReadOnly Property ChildHWND() As Integer Implements ESRI.ArcGIS.Framework.IDockableWindowDef.ChildHWND
        Get
            Return Me.Handle.ToInt32
        End Get
    End Property
    ''' <summary>
    ''' Named Name1 because the form already has a Name member; it implements the interface's Name,
    ''' the fixed key under which the host identifies this window.
    ''' </summary>
    Public ReadOnly Property Name1() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Name
        Get
            Return "FENDEVEX_LayoutsTableOfContents"
        End Get
    End Property
    ''' <summary>
    ''' Hook is kept as the application, and Me is stored in the global g_pfrmTOCTab so other code
    ''' can reach this window instance.
    ''' </summary>
    Public Sub OnCreate(ByVal Hook As Object) Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnCreate
        m_application = Hook
        g_pfrmTOCTab = Me
    End Sub
    ''' <summary>
    ''' Releases the three layout managers and disposes the form; the Disposed handler then clears
    ''' these and every other manager reference again.
    ''' </summary>
    Public Sub OnDestroy() Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnDestroy
        m_FENDEVEXPageLayoutManager = Nothing
        m_FENDEVEXSeriesLayoutManager = Nothing
        m_FENDEVEXBookLayoutManager = Nothing
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Returning the form itself means anyone asking the host for this window's user data gets this
    ''' TOCWindow instance.
    ''' </summary>
    ReadOnly Property UserData() As Object Implements ESRI.ArcGIS.Framework.IDockableWindowDef.UserData
        Get
            Return Me
        End Get
    End Property

    Private Sub OnNewDocument()
        ' With And, not AndAlso, all three counts are read every time; only a document with no
        ' page layouts, no series layouts and no books gets a default page layout and the
        ' "PageLayout1" active key.
        If m_FENDEVEXPageLayoutManager.Count = 0 And m_FENDEVEXSeriesLayoutManager.Count = 0 And m_FENDEVEXBookLayoutManager.BookCount = 0 Then
            m_FENDEVEXPageLayoutManager.AddDefault()
            g_pActiveNodeKey = "PageLayout1"
            g_bListPages = True
            g_lListPagesMaximum = 500
        End If

        ' Covers a document that already has layouts but no recorded active key; the key and
        ' page-listing defaults then match the empty-document case.
        If g_pActiveNodeKey = "" Then
            g_pActiveNodeKey = "PageLayout1"
            g_bListPages = True
            g_lListPagesMaximum = 500
        End If
        m_pCurrentNodeKey = g_pActiveNodeKey
        ' The first-refresh flag is set before RefreshTreeView rebuilds the tree for the new
        ' document.
        m_bDocumentsFirstRefresh = True
        RefreshTreeView()
    End Sub

    Private Sub OnOpenDocument()
        ' Same seeding and refresh as OnNewDocument, so a change to one of the two handlers should
        ' be repeated in the other.
        If m_FENDEVEXPageLayoutManager.Count = 0 And m_FENDEVEXSeriesLayoutManager.Count = 0 And m_FENDEVEXBookLayoutManager.BookCount = 0 Then
            m_FENDEVEXPageLayoutManager.AddDefault()
            g_pActiveNodeKey = "PageLayout1"
            g_bListPages = True
            g_lListPagesMaximum = 500
        End If

        If g_pActiveNodeKey = "" Then
            g_pActiveNodeKey = "PageLayout1"
            g_bListPages = True
            g_lListPagesMaximum = 500
        End If
        m_pCurrentNodeKey = g_pActiveNodeKey
        m_bDocumentsFirstRefresh = True
        RefreshTreeView()


    End Sub


    ''' <summary>
    ''' Clears the application and every manager reference when the form is disposed, so the form
    ''' holds none of them afterwards.
    ''' </summary>
    Private Sub TOCWindow_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        m_FENDEVEXPageLayoutManager = Nothing
        m_FENDEVEXSeriesLayoutManager = Nothing
        m_FENDEVEXBookLayoutManager = Nothing
        m_application = Nothing
        m_pMapSeriesManager = Nothing
        m_pThematicSeriesManager = Nothing
        m_pSeriesLocatorManager = Nothing
        m_pSeriesKeyManager = Nothing
        m_pSeriesTextManager = Nothing
        m_pGeoTextManager = Nothing
        m_pSeriesIndexManager = Nothing
        m_pPageIndexManager = Nothing
        m_pDynamicLegendManager = Nothing
        m_pAnchorManager = Nothing
        m_pDetailFrameManager = Nothing
        m_pSelriNexElements = Nothing
    End Sub

    Private Sub TOCWindow_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Each Load creates fresh managers; m_application must already be set by OnCreate, because
        ' Document is read from it below.
        m_FENDEVEXPageLayoutManager = New FENDEVEXPageLayouts.FENDEVEXPageLayoutManager
        m_FENDEVEXSeriesLayoutManager = New FENDEVEXSeriesLayouts.FENDEVEXSeriesLayoutManager
        m_FENDEVEXBookLayoutManager = New FENDEVEXBookLayouts.FENDEVEXBookLayoutManager
        m_pMapSeriesManager = New FENDEVEXMapSeries.FENDEVEXMapSeriesManager
        m_pThematicSeriesManager = New FENDEVEXThemes.FENDEVEXThematicSeriesManager
        m_pSeriesLocatorManager = New FENDEVEXLocator.FENDEVEXSeriesLocatorManager
        m_pSeriesKeyManager = New FENDEVEXKey.FENDEVEXSeriesKeyManager
        m_pSeriesTextManager = New FENDEVEXSeriesText.FENDEVEXSeriesTextManager
        m_pGeoTextManager = New FENDEVEXGeoText.FENDEVEXGeoTextManager
        m_pSeriesIndexManager = New FENDEVEXSeriesIndex.FENDEVEXSeriesIndexManager
        m_pPageIndexManager = New FENDEVEXPageIndex.FENDEVEXPageIndexManager
        m_pDynamicLegendManager = New FENDEVEXDynamicLegend.FENDEVEXDynamicLegendManager
        m_pAnchorManager = New FENDEVEXAnchor.FENDEVEXAnchorManager
        m_pDetailFrameManager = New FENDEVEXDetailFrame.FENDEVEXDetailFrameManager
        m_pSelriNexElements = New Microsoft.VisualBasic.Collection
        m_pMxDoc = m_application.Document
        ' The document is kept for the WithEvents handlers and is also passed to
        ' SetUpDocumentEvent.
        SetUpDocumentEvent(m_application.Document)

        g_bListPages = True
        g_lListPagesMaximum = 500

        ' The element panel starts hidden; later handlers clear or refresh its grid only while it
        ' is visible.
        PanelSelriNexElements.Visible = False

        m_pCopyFromPageLayout = ""

        ' A key already held in the global from earlier use is kept, and only an empty key falls
        ' back to "PageLayout1" with page listing on and a 500-page cap.
        If g_pActiveNodeKey = "" Then
            g_pActiveNodeKey = "PageLayout1"
            g_bListPages = True
            g_lListPagesMaximum = 500
        End If

        m_pCurrentNodeKey = g_pActiveNodeKey
        m_bDocumentsFirstRefresh = True

    End Sub

    ''' <summary>
    ''' Guards run in order: unknown active key, current node already active, then an editing
    ''' session in progress. The previously active layout is then saved, and m_pCurrentNode is
    ''' marked active through the book layout manager.
    ''' </summary>
    Public Sub mnuActivateTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim lActivePage As Integer
        Dim pMouseCursor As ESRI.ArcGIS.Framework.IMouseCursor
        Dim pPageNodes() As TreeNode
        Dim pNodeActivePage As TreeNode
        Dim pNode As TreeNode


        If g_pActiveNodeKey = "" Then
            MsgBox("Unable to determine which layout is currently active!" & vbCrLf & "Please save and reopen MXD", MsgBoxStyle.Critical, "Restart ArcMap")
            Exit Sub
        End If

        If m_pCurrentNodeKey = g_pActiveNodeKey Then
            MsgBox("Page is already active!", MsgBoxStyle.Information, "Already Active")
            Exit Sub
        End If

        If LayoutIsBeingEdited() = True Then
            MsgBox("You must stop editing before changing the active layout!", MsgBoxStyle.Critical, "Stop Editing Session")
            Exit Sub
        End If

        If PanelSelriNexElements.Visible = True Then
            m_pSelriNexElements = Nothing
            DataGridElementList.Rows.Clear()
        End If

        pMouseCursor = New ESRI.ArcGIS.Framework.MouseCursorClass


        ' Searches all levels of the tree for the active key and takes the first match, so a node
        ' with that name has to exist.
        pNode = tvwLayouts.Nodes.Find(g_pActiveNodeKey, True)(0)

        ' The parent's name chooses the saver: "PageLayouts" goes to the page manager,
        ' "SeriesLayouts" to the series manager, and any other parent to the book manager's
        ' UpdateTemplate.
        If pNode.Parent.Name = "PageLayouts" Then
            pMouseCursor.SetCursor(2)
            m_application.StatusBar.Message(0) = "Saving Current Layout..."
            m_FENDEVEXPageLayoutManager.Update(g_pActiveNodeKey)
        ElseIf pNode.Parent.Name = "SeriesLayouts" Then
            pMouseCursor.SetCursor(2)
            m_application.StatusBar.Message(0) = "Saving Current Series Template..."
            m_FENDEVEXSeriesLayoutManager.Update(g_pActiveNodeKey)
        Else
            pMouseCursor.SetCursor(2)
            m_application.StatusBar.Message(0) = "Saving Current Section Template..."
            m_FENDEVEXBookLayoutManager.UpdateTemplate(g_pActiveNodeKey)
        End If


        pMouseCursor.SetCursor(2)
        m_application.StatusBar.Message(0) = "Activating Section Template..."

        ' The old node loses its suffix, so "Book1 (Active)" reads "Book1" again, and the newly
        ' chosen node gains it and is shown in bold.
        UnboldAllNodes()

        pNode.Text = Replace(pNode.Text, " (Active)", "")

        m_pCurrentNode.NodeFont = New Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
        m_pCurrentNode.Text = m_pCurrentNode.Text & " (Active)"
        m_FENDEVEXBookLayoutManager.ActivateTemplate(m_pCurrentNode.Name)
        g_pActiveNodeKey = m_pCurrentNode.Name

        ' Page nodes are handled only while pages are listed. With the default 500-page cap, a
        ' default page of 620 bolds the "<name>Page$$MAX" node, while page 12 bolds
        ' "<name>Page12"; if the node is not found, nothing is bolded.
        If g_bListPages = True Then
            lActivePage = m_FENDEVEXBookLayoutManager.TemplateDefaultPage(g_pActiveNodeKey)
            If lActivePage > g_lListPagesMaximum Then
                pPageNodes = tvwLayouts.Nodes.Find(m_pCurrentNode.Name & "Page$$MAX", True)
                If pPageNodes.Length > 0 Then
                    pNodeActivePage = tvwLayouts.Nodes.Find(m_pCurrentNode.Name & "Page$$MAX", True)(0)
                    pNodeActivePage.NodeFont = New Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                    pNodeActivePage.Text = pNodeActivePage.Text
                End If
            Else
                pPageNodes = tvwLayouts.Nodes.Find(m_pCurrentNode.Name & "Page" & lActivePage, True)
                If pPageNodes.Length > 0 Then
                    pNodeActivePage = tvwLayouts.Nodes.Find(m_pCurrentNode.Name & "Page" & lActivePage, True)(0)
                    pNodeActivePage.NodeFont = New Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                    pNodeActivePage.Text = pNodeActivePage.Text
                End If
            End If

        End If

        ' Records the newly active node's display text and type, always "SectionTemplate" in this
        ' handler, whichever tree group the node belongs to.
        ActiveNodeName = m_pCurrentNode.Text
        ActiveNodeType = "SectionTemplate"

        ' The element list was emptied above when the panel was visible, so it is rebuilt here for
        ' the new active template.
        If PanelSelriNexElements.Visible Then
            RefreshSelriNexElementList()
        End If

    End Sub

    ''' <summary>
    ''' Each move handler passes the selected key and a direction to the book manager, then rebuilds
    ''' the tree so the displayed order matches the manager's new order.
    ''' </summary>
    Public Sub mnuBookLayoutMoveBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXBookLayoutManager.MoveBook(m_pCurrentNodeKey, FENDEVEXBookLayouts.FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Bottom)
        RefreshTreeView()
    End Sub

    Public Sub mnuBookLayoutMoveDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXBookLayoutManager.MoveBook(m_pCurrentNodeKey, FENDEVEXBookLayouts.FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
        RefreshTreeView()
    End Sub

    Public Sub mnuBookLayoutMoveTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXBookLayoutManager.MoveBook(m_pCurrentNodeKey, FENDEVEXBookLayouts.FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Top)
        RefreshTreeView()
    End Sub

    Public Sub mnuBookLayoutMoveUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXBookLayoutManager.MoveBook(m_pCurrentNodeKey, FENDEVEXBookLayouts.FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
        RefreshTreeView()
    End Sub

    ''' <summary>
    ''' Only records the source: the same node name goes into all three copy fields, so a later
    ''' paste of any layout kind can find it.
    ''' </summary>
    Public Sub mnuCopyPageLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_pCopyFromPageLayout = m_pCurrentNode.Name
        m_pCopyFromSeriesTemplateLayout = m_pCurrentNode.Name
        m_pCopyFromSectionTemplateLayout = m_pCurrentNode.Name
    End Sub

    ''' <summary>
    ''' Flips page listing on or off; the tree must be rebuilt for page nodes to appear or
    ''' disappear.
    ''' </summary>
    Public Sub mnuHideShowPages_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If g_bListPages = True Then
            g_bListPages = False
        Else
            g_bListPages = True
        End If
        RefreshTreeView()
    End Sub

    ''' <summary>
    ''' Page-layout moves work like the book moves, but go through the page layout manager's
    ''' MoveLayout.
    ''' </summary>
    Public Sub mnuMovePageLayoutBottom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXPageLayoutManager.MoveLayout(m_pCurrentNodeKey, FENDEVEXPageLayouts.FENDEVEXPageLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Bottom)
        RefreshTreeView()
    End Sub

    Public Sub mnuMovePageLayoutDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXPageLayoutManager.MoveLayout(m_pCurrentNodeKey, FENDEVEXPageLayouts.FENDEVEXPageLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
        RefreshTreeView()
    End Sub

End Class
