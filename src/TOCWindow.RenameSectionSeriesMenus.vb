' Context-menu click handlers for the layout tree, turning each command on the right-clicked node
' into calls on the page, series or book layout managers and then rebuilding the tree with
' RefreshTreeView. Handlers share the clicked node (m_pCurrentNode, or its key in
' m_pCurrentNodeKey) and the active layout's key in g_pActiveNodeKey. The active node's text
' carries an " (Active)" suffix, which rename and paste code strips to get the bare name. Copy
' handlers record a source key that the paste handlers read later. Activation saves the currently
' active layout through whichever manager owns it before switching, and some actions run ArcMap
' command items looked up by UID, doing nothing when no match is found.
Option Strict Off
Option Explicit On

Imports System.Windows
Imports System.Drawing
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Output
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports FENDEVEXExceptionHandler
Imports FENDEVEXPageLayouts
Imports FENDEVEXSeriesLayouts
Imports FENDEVEXBookLayouts
Imports FENDEVEXThemes
Imports FENDEVEXLocator
Imports FENDEVEXKey
Imports FENDEVEXSeriesText
Imports FENDEVEXGeoText
Imports FENDEVEXSeriesIndex
Imports FENDEVEXPageIndex
Imports FENDEVEXDynamicLegend
Imports FENDEVEXAnchor
Imports FENDEVEXDetailFrame

Partial Public Class TOCWindow
    Inherits System.Windows.Forms.UserControl
    Implements IDockableWindowDef
    
#Region "Section Context Menu Item Click Events"
    ''' <summary>
    ''' Renames a book. Node Name is the key the manager uses, and Text is only the display name. An
    ''' active "Atlas (Active)" is offered as "Atlas". InputBox returns "" on Cancel, so after
    ''' trimming, Cancel and a blank entry both leave the name unchanged.
    ''' </summary>
    Public Sub mnuRenameBookLayout_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim sNewName As String
        Dim sOldName As Object

        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            sOldName = Replace(m_pCurrentNode.Text, " (Active)", "")
        Else
            sOldName = m_pCurrentNode.Text
        End If

        sNewName = InputBox("Enter New Name:", "Rename", sOldName)
        sNewName = VB.Trim(sNewName)
        If sNewName = "" Then Exit Sub
        m_FENDEVEXBookLayoutManager.RenameBook(m_pCurrentNode.Name, sNewName)
        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' Same prompt-and-trim flow as the book rename, but the new name goes to the page layout
    ''' manager.
    ''' </summary>
    Public Sub mnuRenamePageLayout_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim sNewName As String
        Dim sOldName As Object

        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            sOldName = Replace(m_pCurrentNode.Text, " (Active)", "")
        Else
            sOldName = m_pCurrentNode.Text
        End If

        sNewName = InputBox("Enter New Name:", "Rename", sOldName)
        sNewName = VB.Trim(sNewName)
        If sNewName = "" Then Exit Sub
        m_FENDEVEXPageLayoutManager.Rename((m_pCurrentNode.Name), sNewName)
        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' Same flow, renaming a section through the book layout manager.
    ''' </summary>
    Public Sub mnuRenameSection_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim sNewName As String
        Dim sOldName As Object

        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            sOldName = Replace(m_pCurrentNode.Text, " (Active)", "")
        Else
            sOldName = m_pCurrentNode.Text
        End If
        sNewName = InputBox("Enter New Name:", "Rename", sOldName)
        sNewName = VB.Trim(sNewName)
        If sNewName = "" Then Exit Sub
        m_FENDEVEXBookLayoutManager.RenameSection(m_pCurrentNode.Name, sNewName)
        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' Same flow, renaming a section template through the book layout manager.
    ''' </summary>
    Public Sub mnuRenameTemplate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim sNewName As String
        Dim sOldName As Object

        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            sOldName = Replace(m_pCurrentNode.Text, " (Active)", "")
        Else
            sOldName = m_pCurrentNode.Text
        End If

        sNewName = InputBox("Enter New Name:", "Rename", sOldName)
        sNewName = VB.Trim(sNewName)
        If sNewName = "" Then Exit Sub
        m_FENDEVEXBookLayoutManager.RenameTemplate(m_pCurrentNode.Name, sNewName)
        RefreshTreeView()

    End Sub
    ''' <summary>
    ''' The four section move handlers key off m_pCurrentNodeKey rather than m_pCurrentNode.Name.
    ''' The tree is rebuilt so the new order shows.
    ''' </summary>
    Public Sub mnuSectionMoveBottom_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveSection(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Bottom)
        RefreshTreeView()
    End Sub
    Public Sub mnuSectionMoveDown_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveSection(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
        RefreshTreeView()
    End Sub
    Public Sub mnuSectionMoveTop_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveSection(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Top)
        RefreshTreeView()
    End Sub
    Public Sub mnuSectionMoveUp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveSection(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' Section properties are edited by a separate ArcMap command, found on the document's command
    ''' bars by its UID string; if it isn't registered, the click does nothing.
    ''' </summary>
    Public Sub mnuSectionProperties_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim pUID As IUID
        Dim pItem As ICommandItem

        pUID = New UIDClass
        pUID.Value = "FENDEVEXLayoutsCmds.EditSectionProperties"
        pItem = m_application.Document.CommandBars.Find(pUID)
        If Not pItem Is Nothing Then
            pItem.Execute()
        End If
    End Sub
    ''' <summary>
    ''' Pasting on a section reuses the template paste handler, passing that menu item as the
    ''' sender.
    ''' </summary>
    Public Sub mnuSectionPaste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        mnuTemplatePaste_Click(mnuTemplatePaste, New System.EventArgs())
    End Sub
    Public Sub mnuSectionNewTemplate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' Without a Pro license a section may hold only one template, so adding is refused once
        ' the count is above zero. The first template is allowed on any license.
        Dim lCount As Integer = m_FENDEVEXBookLayoutManager.TemplateCount(m_pCurrentNode.Name)
        If lCount > 0 And LicenseLevel() <> FENDEVEXLicense.FENDEVEXPro Then
            MsgBox("A Pro license is required to add multiple templates to a section!" & vbNewLine & vbNewLine & "Please remove existing template before adding new template.", MsgBoxStyle.Critical, "Can't Add Template!")
            Exit Sub
        End If
        m_FENDEVEXBookLayoutManager.AddNewTemplate(m_pCurrentNode.Name)
        RefreshTreeView()
    End Sub
#End Region

#Region "Object Context Menu Item Click Events"
    Public Sub mnuSeriesLayoutPageSetDefault_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim lPage As Integer
        Dim sPage As String
        Dim sLayoutName As String
        Dim pTNObj As TreeNode
        Dim sNodeName As String

        ' Only Pro, Advanced and Basic licenses may set a default page; any other level returns
        ' silently.
        If LicenseLevel() = FENDEVEXLicense.FENDEVEXPro Or LicenseLevel() = FENDEVEXLicense.FENDEVEXAdvanced Or LicenseLevel() = FENDEVEXLicense.FENDEVEXBasic Then
        Else
            Exit Sub
        End If
        If mnuSeriesLayoutPageSetDefault.Enabled = False Then Exit Sub
        ' Page nodes sit under their layout node, so the parent's Name is the layout key and page
        ' node names are that key plus "Page" plus a number or "$$MAX".
        sLayoutName = m_pCurrentNode.Parent.Name
        sNodeName = m_pCurrentNode.Name
        ' A page of an inactive layout first activates that layout, unless an edit session is
        ' open. The page node is then re-selected with SetCurrent(sNodeName), because activation
        ' moves the current node to the layout.
        If sLayoutName <> g_pActiveNodeKey Then
            If LayoutIsBeingEdited = True Then
                MsgBox("You must stop editing before changing the active layout!", MsgBoxStyle.Critical, "Stop Editing Session")
                Exit Sub
            Else
                Me.SetCurrent(m_pCurrentNode.Parent.Name)
                Me.Activate()
                SetCurrent(sNodeName)
            End If
        End If
        ' Stripping the prefix leaves the page part. For layout "L1", node "L1Page3" gives "3", so
        ' lPage is 3, while "L1Page$$MAX" gives "$$MAX".
        Select Case Replace(m_pCurrentNode.Name, sLayoutName & "Page", "")
            Case "$$MAX"
                sPage = ""
                ' The "$$MAX" node has no page number of its own, so the user types one; the
                ' prompt starts at the list maximum. A blank or non-numeric answer, or a number
                ' below 1 or beyond Integer range, cancels.
                sPage = InputBox("Enter Page Number", "Display Page", g_lListPagesMaximum)
                sPage = VB.Trim(sPage)
                If sPage = "" Then Exit Sub
                If IsNumeric(sPage) = False OrElse Math.Abs(CDbl(sPage)) >= Integer.MaxValue Then
                    Exit Sub
                End If
                lPage = CInt(sPage)
                If lPage < 1 Then Exit Sub
            Case Else
                lPage = CInt(Replace(m_pCurrentNode.Name, sLayoutName & "Page", ""))
        End Select
        ' After the page is stored, the RefreshLayout command, if found, redraws the layout so the
        ' new page shows.
        m_FENDEVEXSeriesLayoutManager.SetTemplateDefaultPage(sLayoutName, lPage)

        Dim gUID As IUID = New UIDClass
        gUID.Value = "FENDEVEXLayoutsCmds.RefreshLayout"
        Dim cmdItem As ICommandItem
        cmdItem = m_application.Document.CommandBars.Find(gUID)
        If Not cmdItem Is Nothing Then cmdItem.Execute()
        ' Bold marks the active layout and its default page, so all nodes are unbolded and both
        ' marks are set again. Nodes.Find(...)(0) requires a node with that key to exist in the
        ' tree.
        UnboldAllNodes()
        pTNObj = Me.tvwLayouts.Nodes.Find(m_pCurrentNode.Parent.Name, True)(0)
        pTNObj.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, FontStyle.Bold)
        ' Reassigning Text after changing NodeFont makes the TreeView re-measure the node, so the
        ' wider bold text isn't clipped.
        pTNObj.Text = pTNObj.Text

        ' Pages above g_lListPagesMaximum have no node of their own, so the "$$MAX" node is bolded
        ' for them. With a maximum of 20, page 35 bolds "L1Page$$MAX" and page 7 bolds "L1Page7".
        If lPage > g_lListPagesMaximum Then
            pTNObj = Me.tvwLayouts.Nodes.Find(sLayoutName & "Page$$MAX", True)(0)
            pTNObj.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, FontStyle.Bold)
            pTNObj.Text = pTNObj.Text
        Else
            pTNObj = Me.tvwLayouts.Nodes.Find(sLayoutName & "Page" & lPage, True)(0)
            pTNObj.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, FontStyle.Bold)
            pTNObj.Text = pTNObj.Text
        End If
    End Sub
    ''' <summary>
    ''' Pasting on the series layouts group reuses the series template paste handler.
    ''' </summary>
    Public Sub mnuSeriesLayoutsPaste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        mnuSeriesTemplatePaste_Click(mnuSeriesTemplatePaste, New System.EventArgs())
    End Sub
    Public Sub mnuSeriesTemplateActivate_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim pNode As TreeNode
        Dim pMouseCursor As IMouseCursor
        Dim lPage As Integer

        ' Three guards come before any change: the active key must be known, the clicked template
        ' must not already be active, and no edit session may be open.
        If g_pActiveNodeKey = "" Then
            MsgBox("Unable to determine which layout is currently active!" & vbNewLine & "Please save and reopen MXD", MsgBoxStyle.Critical, "Restart ArcMap")
            Exit Sub
        End If
        If m_pCurrentNodeKey = g_pActiveNodeKey Then
            MsgBox("Page is already active!", MsgBoxStyle.Information, "Already Active")
            Exit Sub
        End If
        If LayoutIsBeingEdited = True Then
            MsgBox("You must stop editing before changing the active layout!", MsgBoxStyle.Critical, "Stop Editing Session")
            Exit Sub
        End If
        ' The element list is cleared while switching and rebuilt for the new layout further down,
        ' so it never shows elements of the old one.
        If PanelSelriNexElements.Visible = True Then
            m_pSelriNexElements = Nothing
            DataGridElementList.Rows.Clear()
        End If

        pMouseCursor = New MouseCursor
        ' get the current active layout
        ' save current active layout through the manager that holds it
        pNode = Me.tvwLayouts.Nodes.Find(g_pActiveNodeKey, True)(0)
        ' The owner of the active node follows from its parent node: "PageLayouts" goes to the
        ' page manager and "SeriesLayouts" to the series manager. Anything else is treated as a
        ' section template and saved through the book manager.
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
        m_application.StatusBar.Message(0) = "Activating Series Template..."

        ' The tree markers move from the old active node to the new one: the suffix is removed
        ' from the old node, and the new one is bolded and gets the suffix.
        UnboldAllNodes()
        pNode.Text = Replace(pNode.Text, " (Active)", "")
        m_pCurrentNode.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, FontStyle.Bold)
        m_pCurrentNode.Text = m_pCurrentNode.Text & " (Active)"

        ' The template is activated first, and only then does g_pActiveNodeKey take its key, so
        ' both stay in step with what the manager now shows.
        m_FENDEVEXSeriesLayoutManager.Activate((m_pCurrentNode.Name))
        g_pActiveNodeKey = m_pCurrentNode.Name

        ' When page nodes are listed, the template's default page is bolded too, using the same
        ' "$$MAX" rule as setting a default page.
        If g_bListPages Then
            lPage = m_FENDEVEXSeriesLayoutManager.TemplateDefaultPage(g_pActiveNodeKey)
            If lPage > g_lListPagesMaximum Then
                pNode = tvwLayouts.Nodes.Find(m_pCurrentNode.Name & "Page$$MAX", True)(0)
                pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                pNode.Text = pNode.Text
            Else
                pNode = tvwLayouts.Nodes.Find(m_pCurrentNode.Name & "Page" & lPage, True)(0)
                pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                pNode.Text = pNode.Text
            End If
        End If

        If PanelSelriNexElements.Visible = True Then
            RefreshSelriNexElementList()
        End If

        ' ActiveNodeName holds the node text including the " (Active)" suffix just appended.
        ActiveNodeName = m_pCurrentNode.Text
        ActiveNodeType = "SeriesLayout"

    End Sub
    ''' <summary>
    ''' Copy stores the same key in all three copy-source fields, so whichever paste handler runs
    ''' next uses this node as its source.
    ''' </summary>
    Public Sub mnuSeriesTemplateCopy_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_pCopyFromPageLayout = m_pCurrentNode.Name
        m_pCopyFromSeriesTemplateLayout = m_pCurrentNode.Name
        m_pCopyFromSectionTemplateLayout = m_pCurrentNode.Name
    End Sub
    Public Sub mnuSeriesTemplateMoveBottom_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXSeriesLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXSeriesLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Bottom)
        RefreshTreeView()
    End Sub
    Public Sub mnuSeriesTemplateMoveDown_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXSeriesLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXSeriesLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
        RefreshTreeView()
    End Sub
    Public Sub mnuSeriesTemplateMoveTop_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXSeriesLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXSeriesLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Top)
        RefreshTreeView()
    End Sub
    Public Sub mnuSeriesTemplateMoveUp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXSeriesLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXSeriesLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
        RefreshTreeView()
    End Sub
    Public Sub mnuSeriesTemplatePaste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim pNewPage As IPageLayout
        Dim pMxDoc As IMxDocument

        Dim pPageLayoutObj As IPageLayout
        Dim pMouseCursor As IMouseCursor

        Dim sLayoutName As String
        Dim pCopy As IObjectCopy

        ' An empty source key means nothing has been copied, so paste does nothing.
        If m_pCopyFromSeriesTemplateLayout = "" Then Exit Sub
        pMouseCursor = New MouseCursor
        pMouseCursor.SetCursor(2)
        m_application.StatusBar.Message(0) = "Copying Layout..."

        ' The pasted template takes the source's display name, without the active suffix.
        If tvwLayouts.Nodes.Find(m_pCopyFromSeriesTemplateLayout, True)(0).Name = g_pActiveNodeKey Then
            sLayoutName = Replace(tvwLayouts.Nodes.Find(m_pCopyFromSeriesTemplateLayout, True)(0).Text, " (Active)", "")
        Else
            sLayoutName = tvwLayouts.Nodes.Find(m_pCopyFromSeriesTemplateLayout, True)(0).Text
        End If

        ' When the source is the active layout, its current state lives in the document's page
        ' layout, which ObjectCopy deep-copies.
        If tvwLayouts.Nodes.Find(m_pCopyFromPageLayout, True)(0).Name = g_pActiveNodeKey Then
            pMxDoc = m_application.Document
            pPageLayoutObj = pMxDoc.PageLayout

            pCopy = New ObjectCopy
            pNewPage = pCopy.Copy(pPageLayoutObj)
        Else
            ' Otherwise the source's node type picks the manager that can produce a copy. Any
            ' other type pastes nothing.
            If GetNodeType(m_pCopyFromSeriesTemplateLayout) = "PageLayout" Then
                pNewPage = m_FENDEVEXPageLayoutManager.Copy(m_pCopyFromSeriesTemplateLayout)
            ElseIf GetNodeType(m_pCopyFromSeriesTemplateLayout) = "SeriesLayout" Then
                pNewPage = m_FENDEVEXSeriesLayoutManager.Copy(m_pCopyFromSeriesTemplateLayout)
            ElseIf GetNodeType(m_pCopyFromSeriesTemplateLayout) = "SectionTemplate" Then
                pNewPage = m_FENDEVEXBookLayoutManager.CopyTemplate(m_pCopyFromSeriesTemplateLayout)
            Else
                Exit Sub
            End If
        End If

        ' Whatever kind of layout the source was, the copy is added as a series template, so
        ' pasting here can turn a page layout or section template into a series template.
        m_FENDEVEXSeriesLayoutManager.Add(pNewPage, sLayoutName)

        RefreshTreeView()
        m_application.StatusBar.Message(0) = ""
    End Sub
    Public Sub mnuSeriesTemplateRemove_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim lSeriesCount As Object
        Dim lPageCount As Object
        Dim lTemplateCount As Object
        Dim lTotalCount As Object
        Dim sNewKey As String
        Dim lIndex As Integer
        Dim colKeys As Collection

        ' Removal goes ahead only on Yes; any other answer leaves everything as it was.
        Select Case MsgBox("This operation can not be undone!" & vbNewLine & vbNewLine & "Remove selected Map Series Template?", MsgBoxStyle.YesNo, "Can't Undo")
            Case MsgBoxResult.Yes
                ' The total counts layouts of all three kinds. The Object-typed counts are added
                ' by late binding, which Option Strict Off allows.
                lPageCount = m_FENDEVEXPageLayoutManager.Count
                lSeriesCount = m_FENDEVEXSeriesLayoutManager.Count
                lTemplateCount = m_FENDEVEXBookLayoutManager.AllTemplateCount
                lTotalCount = lPageCount + lSeriesCount + lTemplateCount
                ' If this template is the last layout, a default page layout is created before the
                ' removal and then activated. Keys.Item(1) is the first key, because VB
                ' Collections are 1-based.
                If lTotalCount = 1 Then
                    MsgBox("There must always be at least one layout in document!" & vbNewLine & vbNewLine & "Creating default layout.", MsgBoxStyle.Information, "Creating Default Layout")
                    m_FENDEVEXPageLayoutManager.AddNew()
                    m_FENDEVEXSeriesLayoutManager.Remove((m_pCurrentNode.Name))
                    sNewKey = m_FENDEVEXPageLayoutManager.Keys.Item(1)
                    m_FENDEVEXPageLayoutManager.Activate(sNewKey)
                    g_pActiveNodeKey = sNewKey
                    m_pCurrentNodeKey = sNewKey
                    RefreshTreeView()
                    Exit Sub
                End If
                ' Picks the first other series template as the replacement. With keys {"S1","S2"}
                ' and "S1" removed, sNewKey becomes "S2"; if "S1" is the only one, it stays "".
                colKeys = m_FENDEVEXSeriesLayoutManager.Keys
                sNewKey = ""
                For lIndex = 1 To colKeys.Count
                    If colKeys.Item(lIndex) <> m_pCurrentNode.Name Then
                        sNewKey = colKeys.Item(lIndex)
                        Exit For
                    End If
                Next
                ' Removing the active template needs a new active layout: another series template
                ' if there is one, else the first page layout, else the first section template.
                ' The counts were taken before removal, so they still include the removed template
                ' only in lSeriesCount.
                If m_pCurrentNode.Name = g_pActiveNodeKey Then
                    If sNewKey = "" Then
                        m_FENDEVEXSeriesLayoutManager.Remove((m_pCurrentNode.Name))
                        If lPageCount > 0 Then
                            sNewKey = m_FENDEVEXPageLayoutManager.Keys.Item(1)
                            m_FENDEVEXPageLayoutManager.Activate(sNewKey)
                        ElseIf lTemplateCount > 0 Then
                            sNewKey = m_FENDEVEXBookLayoutManager.AllTemplateKeys.Item(1)
                            m_FENDEVEXBookLayoutManager.ActivateTemplate((sNewKey))
                        End If
                        g_pActiveNodeKey = sNewKey
                        m_pCurrentNodeKey = sNewKey

                        RefreshTreeView()
                    Else
                        m_FENDEVEXSeriesLayoutManager.Remove((m_pCurrentNode.Name))
                        m_FENDEVEXSeriesLayoutManager.Activate(sNewKey)
                        g_pActiveNodeKey = sNewKey
                        m_pCurrentNodeKey = sNewKey
                        RefreshTreeView()
                    End If
                Else
                    ' Removing an inactive template leaves the active layout alone and only moves
                    ' the current-node key to a replacement.
                    m_FENDEVEXSeriesLayoutManager.Remove((m_pCurrentNode.Name))
                    If sNewKey = "" Then
                        If lPageCount > 0 Then
                            sNewKey = m_FENDEVEXPageLayoutManager.Keys.Item(1)
                        ElseIf lTemplateCount > 0 Then
                            sNewKey = m_FENDEVEXBookLayoutManager.AllTemplateKeys.Item(1)
                        End If
                    End If
                    m_pCurrentNodeKey = sNewKey
                    RefreshTreeView()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same prompt-and-trim flow as the other renames, renaming a series template through the
    ''' series layout manager.
    ''' </summary>
    Public Sub mnuSeriesTemplateRename_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim sNewName As String
        Dim sOldName As Object

        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            sOldName = Replace(m_pCurrentNode.Text, " (Active)", "")
        Else
            sOldName = m_pCurrentNode.Text
        End If
        sNewName = InputBox("Enter New Name:", "Rename", sOldName)
        sNewName = VB.Trim(sNewName)

        If sNewName = "" Then Exit Sub

        m_FENDEVEXSeriesLayoutManager.Rename((m_pCurrentNode.Name), sNewName)

        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' Template copy fills all three copy-source fields exactly as the series copy does.
    ''' </summary>
    Public Sub mnuTemplateCopy_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_pCopyFromPageLayout = m_pCurrentNode.Name
        m_pCopyFromSeriesTemplateLayout = m_pCurrentNode.Name
        m_pCopyFromSectionTemplateLayout = m_pCurrentNode.Name
    End Sub
    ''' <summary>
    ''' Moves the section template to the bottom of its list through the book layout manager, then
    ''' rebuilds the tree.
    ''' </summary>
    Public Sub mnuTemplateMoveBottom_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Bottom)
        RefreshTreeView()
    End Sub
    Public Sub mnuShowToolbar_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim pUID As IUID
        Dim pTB As ICommandBar

        pUID = New UIDClass
        pUID.Value = "FENDEVEXLayoutsTB.FENDEVEXLayoutsToolbar"
        ' The toolbar is found by its UID. A hidden toolbar is docked with esriDockShow, a visible
        ' one only gets a notice, and an unregistered one is ignored.
        pTB = m_application.Document.CommandBars.Find(pUID)

        If Not pTB Is Nothing Then
            If pTB.IsVisible = False Then
                pTB.Dock(esriDockFlags.esriDockShow, Nothing)
            Else
                MsgBox("Toolbar is already visible", MsgBoxStyle.Information, "Toolbar Visible")
            End If
        End If

    End Sub
#End Region
End Class
