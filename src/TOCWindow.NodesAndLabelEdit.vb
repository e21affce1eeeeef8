' Rebuilds a layout tree from three managers: standalone page layouts, series layouts with their
' pages, and books whose section templates and pages are hung under the book node. The active
' layout is then shown in bold with an " (Active)" suffix. The user's current selection and
' expanded nodes are restored. Node image indexes double as node types: they decide which entries
' can be activated, relabelled or renamed through the managers. Shared state (m_pCurrentNode,
' m_pCurrentNodeKey, g_pActiveNodeKey) is written by the rebuild, by selection and by SetCurrent,
' and is read by the activation and label-edit handlers. Menu items are enabled according to the
' licence tier returned by LicenseLevel.
Option Explicit On
Option Strict Off
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Partial Public Class TOCWindow
    Inherits System.Windows.Forms.UserControl
    Implements IDockableWindowDef

    'Update TOC
    Private Sub RefreshTreeViewSimplified()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim p As Integer
        Dim q As Integer
        Dim r As Integer
        Dim PageLayoutKey As String
        Dim PageLayoutKeys As Collection
        Dim PageKeys As Collection
        Dim SeriesKey As String
        Dim SeriesKeys As Collection
        Dim pNode As TreeNode
        Dim SectionKey As String
        Dim SectionKeys As Collection
        Dim TemplateKey As String
        Dim TemplateKeys As Collection
        Dim SectionPageTemplateKeys As Collection
        Dim BookKey As String
        Dim BookKeys As Collection
        Dim SectionPageTemplateKey As String
        Dim KeyParts() As String
        Dim SectionOffset As Integer

        'Save info on which nodes are expanded
        Dim ExpandedStatus As New Collection
        ' The expanded state must be captured before the nodes are cleared, because clearing
        ' discards every node along with its IsExpanded flag.
        ExpandedStatus = RecordNodeExpandedStatus()
        'Remove all tvwLayouts nodes
        tvwLayouts.Nodes.Clear()

        'page layouts
        PageLayoutKeys = m_FENDEVEXPageLayoutManager.Keys
        ' Each page layout becomes a top-level node keyed by its manager key and given image index
        ' 2, which GetNodeType later reads back as "PageLayout".
        For i = 1 To PageLayoutKeys.Count
            PageLayoutKey = PageLayoutKeys.Item(i)
            tvwLayouts.Nodes.Add(PageLayoutKey, m_FENDEVEXPageLayoutManager.Name(PageLayoutKey), 2, 2)
            ' Find searches the whole tree by node Name and GetValue(0) takes the first match, so
            ' keys are expected to be unique across all managers. A missing key gives an empty
            ' array, and GetValue(0) then throws. With Option Strict Off, ContextMenuStrip is
            ' reached late-bound on the returned Object.
            tvwLayouts.Nodes.Find(PageLayoutKey, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
        Next i

        'series layouts
        SeriesKeys = m_FENDEVEXSeriesLayoutManager.Keys
        For j = 1 To SeriesKeys.Count
            SeriesKey = SeriesKeys.Item(j)
            ' Series layouts use image index 4, and their page children use index 9.
            tvwLayouts.Nodes.Add(SeriesKey, m_FENDEVEXSeriesLayoutManager.Name(SeriesKey), 4, 4)
            tvwLayouts.Nodes.Find(SeriesKey, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
            'series pages
            If (g_bListPages = True) Then
                ' p is the template's default page number, used below to decide which page child
                ' is drawn bold.
                p = m_FENDEVEXSeriesLayoutManager.TemplateDefaultPage(SeriesKey) 'Default page number for template
                PageKeys = m_FENDEVEXSeriesLayoutManager.PartialTemplatePageNames(SeriesKey, g_lListPagesMaximum)
                If PageKeys Is Nothing = False Then
                    If PageKeys.Count >= 1 Then
                        For k = 1 To PageKeys.Count
                            ' Page children are keyed as the series key plus "Page" plus the
                            ' 1-based position k. Activation and default-page handlers can
                            ' therefore rebuild a page key from the series key and an index.
                            tvwLayouts.Nodes.Find(SeriesKey, True).GetValue(0).Nodes.Add(SeriesKey & "Page" & k, PageKeys.Item(k), 9, 9)
                            tvwLayouts.Nodes.Find(SeriesKey & "Page" & k, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                            ' Only the active series bolds its default page, so at most one series
                            ' shows a bold page.
                            If k = p And g_pActiveNodeKey = SeriesKey Then
                                pNode = tvwLayouts.Nodes.Find(SeriesKey & "Page" & k, True).GetValue(0)
                                pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                                ' Reassigning the text after switching to a bold font makes the
                                ' TreeView re-measure the node, so the wider bold text is not
                                ' clipped.
                                pNode.Text = pNode.Text
                            End If
                            'Limit how many series pages to list
                            If k >= g_lListPagesMaximum Then
                                ' The "..." entry has the fixed suffix "$$MAX", so each series can
                                ' hold only one such node.
                                tvwLayouts.Nodes.Find(SeriesKey, True).GetValue(0).Nodes.Add(SeriesKey & "Page" & "$$MAX", "...", 9, 9)
                                tvwLayouts.Nodes.Find(SeriesKey & "Page" & "$$MAX", True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                ' The "..." node is bolded when the default page lies beyond
                                ' the listing limit.
                                If p > g_lListPagesMaximum And g_pActiveNodeKey = SeriesKey Then
                                    pNode = tvwLayouts.Nodes.Find(SeriesKey & "Page" & "$$MAX", True).GetValue(0)
                                    pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                                    pNode.Text = pNode.Text
                                End If
                                Exit For
                            End If
                        Next k
                    End If
                End If

            End If

        Next j

        'booklayouts
        BookKeys = m_FENDEVEXBookLayoutManager.BookKeys
        ' Books use image index 6, and their templates are added directly under the book node with
        ' image index 8.
        For l = 1 To BookKeys.Count
            BookKey = BookKeys.Item(l)
            tvwLayouts.Nodes.Add(BookKey, m_FENDEVEXBookLayoutManager.BookName(BookKey), 6, 6)
            tvwLayouts.Nodes.Find(BookKey, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

            ' Sections are walked only to reach their templates and page entries; no section node
            ' is created in this loop.
            SectionKeys = m_FENDEVEXBookLayoutManager.SectionKeys(BookKey)
            For m = 1 To SectionKeys.Count
                SectionKey = SectionKeys.Item(m)

                'SectionTemplates
                TemplateKeys = m_FENDEVEXBookLayoutManager.TemplateKeys(SectionKey)
                ' The first template loop adds every template of the section before any page nodes
                ' are attached, so the Find on TemplateKey below always resolves.
                For r = 1 To TemplateKeys.Count
                    TemplateKey = TemplateKeys.Item(r)
                    tvwLayouts.Nodes.Find(BookKey, True).GetValue(0).Nodes.Add(TemplateKey, m_FENDEVEXBookLayoutManager.TemplateName(TemplateKey), 8, 8)
                    tvwLayouts.Nodes.Find(TemplateKey, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                Next r

                If g_bListPages = True Then
                    ' SectionOffset is the section's first page number. A page's displayed number
                    ' is its position q in the section's page list plus that offset, minus one.
                    SectionPageTemplateKeys = m_FENDEVEXBookLayoutManager.SectionPageTemplateKeys(SectionKey)
                    SectionOffset = m_FENDEVEXBookLayoutManager.SectionStartingPageNumber(SectionKey)
                    ' The same template list is walked again so each template collects its own
                    ' page children from the section-wide page list.
                    For r = 1 To TemplateKeys.Count
                        TemplateKey = TemplateKeys.Item(r)
                        p = m_FENDEVEXBookLayoutManager.TemplateDefaultPage(TemplateKey) 'Default page number for template
                        PageKeys = m_FENDEVEXBookLayoutManager.PartialTemplatePageNames(TemplateKey, g_lListPagesMaximum)
                        For q = 1 To SectionPageTemplateKeys.Count
                            SectionPageTemplateKey = SectionPageTemplateKeys.Item(q)
                            ' Each section page entry has the form template key, "$", page index;
                            ' part 0 selects the owning template and part 1 is the page's index k
                            ' within that template's page names.
                            KeyParts = Split(SectionPageTemplateKey, "$", -1)
                            SectionPageTemplateKey = KeyParts.GetValue(0)
                            k = CInt(KeyParts.GetValue(1))
                            ' Entries whose index lies beyond the names returned for this template
                            ' are skipped, which also drops pages cut off by the listing limit.
                            If k <= PageKeys.Count Then
                                If TemplateKey = SectionPageTemplateKey Then
                                    If Strings.Right(PageKeys.Item(k), 1) = ")" Then
                                        ' Names ending in ")" lose their trailing parenthesised
                                        ' part. For example, "Map (5)" with SectionOffset = 10 and
                                        ' q = 3: the last "(" is at 5, Left keeps 3 characters
                                        ' ("Map"), and the label becomes "Map (12)".
                                        tvwLayouts.Nodes.Find(TemplateKey, True).GetValue(0).Nodes.Add(TemplateKey & "Page" & k, Strings.Left(PageKeys.Item(k), InStrRev(PageKeys.Item(k), "(", , 1) - 2) & " (" & SectionOffset + q - 1 & ")", 10, 10)
                                        tvwLayouts.Nodes.Find(TemplateKey & "Page" & k, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                    ElseIf InStr(1, PageKeys.Item(k), " ", CompareMethod.Text) > 0 Then
                                        ' Names with a space but no closing parenthesis lose their
                                        ' last word. For example, "Map 5" has its last space at 4,
                                        ' so Left keeps "Map" and, with offset 10 and q = 3, the
                                        ' label is "Map (12)".
                                        tvwLayouts.Nodes.Find(TemplateKey, True).GetValue(0).Nodes.Add(TemplateKey & "Page" & k, Strings.Left(PageKeys.Item(k), InStrRev(PageKeys.Item(k), " ", , 1) - 1) & " (" & SectionOffset + q - 1 & ")", 10, 10)
                                        tvwLayouts.Nodes.Find(TemplateKey & "Page" & k, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                    Else
                                        ' Names with neither pattern are replaced entirely by the
                                        ' section page number. Section template pages use image
                                        ' index 10.
                                        tvwLayouts.Nodes.Find(TemplateKey, True).GetValue(0).Nodes.Add(TemplateKey & "Page" & k, SectionOffset + q - 1, 10, 10)
                                        tvwLayouts.Nodes.Find(TemplateKey & "Page" & k, True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                    End If
                                    ' The template's default page is bolded only when that
                                    ' template is the active layout, mirroring the series case.
                                    If k = p And g_pActiveNodeKey = TemplateKey Then
                                        pNode = tvwLayouts.Nodes.Find(TemplateKey & "Page" & k, True).GetValue(0)
                                        pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                                        pNode.Text = pNode.Text
                                    End If
                                    ' Once the page index reaches the limit, a single "..." child
                                    ' is appended. Exit For then stops scanning further entries
                                    ' for this template.
                                    If k >= g_lListPagesMaximum Then
                                        tvwLayouts.Nodes.Find(TemplateKey, True).GetValue(0).Nodes.Add(TemplateKey & "Page" & "$$MAX", "...", 10, 10)
                                        tvwLayouts.Nodes.Find(TemplateKey & "Page" & "$$MAX", True).GetValue(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                        If p > g_lListPagesMaximum And g_pActiveNodeKey = TemplateKey Then
                                            pNode = tvwLayouts.Nodes.Find(TemplateKey & "Page" & "$$MAX", True).GetValue(0)
                                            pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
                                            pNode.Text = pNode.Text
                                        End If
                                        Exit For
                                    End If
                                End If
                            End If
                        Next q
                    Next r
                End If
            Next m

        Next l

        ' j is reused here as the total node count, including children, to tell an empty tree
        ' apart from a populated one.
        j = tvwLayouts.GetNodeCount(True)
        tvwLayouts.Update()

        If j > 0 Then
            ' A populated tree is assumed to contain the active key. If g_pActiveNodeKey names no
            ' node, GetValue(0) throws.
            pNode = tvwLayouts.Nodes.Find(g_pActiveNodeKey, True).GetValue(0)
            pNode.NodeFont = New System.Drawing.Font(tvwLayouts.Font, FontStyle.Bold)
            ' The " (Active)" suffix is only display text. tvwLayouts_AfterLabelEdit strips it
            ' again before renaming, and ActiveNodeName below includes it.
            pNode.Text = pNode.Text & " (Active)"
            ' If the previous current node vanished in the rebuild, selection falls back to the
            ' active node so the Find below succeeds.
            If KeyExists(m_pCurrentNodeKey) = False Then m_pCurrentNodeKey = g_pActiveNodeKey
            Me.ActiveNodeName = pNode.Text
            Me.ActiveNodeType = GetNodeType(g_pActiveNodeKey)
            pNode = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True).GetValue(0)
            tvwLayouts.SelectedNode = pNode
            Me.CurrentNodeName = pNode.Text
            Me.CurrentNodeKey = m_pCurrentNodeKey
            Me.CurrentNodeType = GetNodeType(m_pCurrentNodeKey)
            m_pCurrentNode = pNode

            ' Any pending copy source is forgotten on every rebuild, so a copy must be pasted
            ' before the next refresh.
            m_pCopyFromPageLayout = ""
            m_pCopyFromSeriesTemplateLayout = ""
            m_pCopyFromSectionTemplateLayout = ""
        Else
            ' With no nodes at all, every name, key and type property is blanked and the active
            ' key is cleared as well.
            pNode = Nothing
            tvwLayouts.SelectedNode = pNode
            Me.ActiveNodeName = ""
            Me.ActiveNodeType = ""
            Me.CurrentNodeName = ""
            Me.CurrentNodeKey = ""
            Me.CurrentNodeType = ""
            g_pActiveNodeKey = ""
            m_pCurrentNode = pNode
            m_pCopyFromPageLayout = ""
            m_pCopyFromSeriesTemplateLayout = ""
            m_pCopyFromSectionTemplateLayout = ""
        End If

        'Set initial node expanded configuration
        If ExpandedStatus Is Nothing = False Then
            ' Expanded state is reapplied only after all nodes exist, because it refers to nodes
            ' by key.
            SetNodeExpandedStatus(ExpandedStatus)
        End If

        ' Menu availability is re-evaluated on each rebuild so newly created menu targets follow
        ' the current licence tier.
        UpdateMenusForLicenseLevel()

        'Change Documentation dirty status
        'Note that this may be called twice because adding new templates in NewPageLayout wizard causes the PageChanged event to fire in
        'page layouts.  Therefore this Refresh method is also called
        'so the m_bDocumentsFirstRefresh variable is being used to prevent two .setdirty calls that involve many document saves when called
        'in close succession.
        If m_bDocumentsFirstRefresh = True Then
            ' The first refresh after the flag is set only clears the flag. Every later refresh
            ' marks the map document dirty through IDocumentDirty.
            m_bDocumentsFirstRefresh = False
        Else
            Dim pMxDoc As IMxDocument
            Dim pDocDirty As IDocumentDirty
            pMxDoc = m_application.Document
            pDocDirty = pMxDoc
            pDocDirty.SetDirty()
        End If

    End Sub
    ''' <summary>
    ''' Maps a node's image index back to a type name. Indexes outside 1 to 10 leave the result
    ''' Nothing. The lookup expects the key to exist, since GetValue(0) on an empty result throws.
    ''' </summary>
    Private Function GetNodeType(ByRef Key As String) As String
        Select Case tvwLayouts.Nodes.Find(Key, True).GetValue(0).ImageIndex
            Case 1
                GetNodeType = "PageLayouts"
            Case 2
                GetNodeType = "PageLayout"
            Case 3
                GetNodeType = "SeriesLayouts"
            Case 4
                GetNodeType = "SeriesLayout"
            Case 5
                GetNodeType = "BookLayouts"
            Case 6
                GetNodeType = "Book"
            Case 7
                GetNodeType = "Section"
            Case 8
                GetNodeType = "SectionTemplate"
            Case 9
                GetNodeType = "SeriesLayoutPage"
            Case 10
                GetNodeType = "SectionTemplatePage"
        End Select
    End Function
    ''' <summary>
    ''' Sums the counts reported by the page, series and book managers; for books the manager's
    ''' total across all templates is used.
    ''' </summary>
    Public Function GetTemplateCount() As Integer
        'Get number of templates
        GetTemplateCount = m_FENDEVEXPageLayoutManager.Count + m_FENDEVEXSeriesLayoutManager.Count + m_FENDEVEXBookLayoutManager.AllTemplateCount
    End Function
    Public Sub RefreshTOC()
        ' Delegates to RefreshTreeView.
        RefreshTreeView()
    End Sub
    Public Sub Activate()
        ' Activation starts from m_pCurrentNode, so a node must already be selected; re-activating
        ' the active layout only shows a message.
        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            MsgBox("Layout is already active!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Already Active")
            Exit Sub
        Else
            ' Activation is routed through the same click handlers as the context menu, with the
            ' menu item itself passed as sender. Collection, book and section nodes match no case
            ' and do nothing.
            Select Case GetNodeType(m_pCurrentNodeKey)
                Case "PageLayout"
                    mnuPageLayoutActivate_Click(mnuPageLayoutActivate, New System.EventArgs)
                Case "SeriesLayout"
                    mnuSeriesTemplateActivate_Click(mnuSeriesTemplateActivate, New System.EventArgs)
                Case "SeriesLayoutPage"
                    mnuSeriesLayoutPageSetDefault_Click(mnuSeriesLayoutPageSetDefault, New System.EventArgs)
                Case "SectionTemplate"
                    mnuActivateTemplate_Click(mnuActivateTemplate, New System.EventArgs)
                Case "SectionTemplatePage"
                    mnuTemplatePageSetDefault_Click(mnuTemplatePageSetDefault, New System.EventArgs)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Unknown keys are ignored silently. A valid key updates the selected node, the cached node
    ''' and key, and the public name, key and type properties together.
    ''' </summary>
    Public Sub SetCurrent(ByRef Key As String)
        If KeyExists(Key) = True Then
            m_pCurrentNode = tvwLayouts.Nodes.Find(Key, True).GetValue(0)
            m_pCurrentNodeKey = Key
            tvwLayouts.SelectedNode = m_pCurrentNode
            Me.CurrentNodeName = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True).GetValue(0).text
            Me.CurrentNodeKey = m_pCurrentNodeKey
            Me.CurrentNodeType = GetNodeType(m_pCurrentNodeKey)
        End If
    End Sub
    ''' <summary>
    ''' Searches all levels of the tree, since Find is called with searchAllChildren True.
    ''' </summary>
    Private Function KeyExists(ByRef Key As String) As Boolean
        If tvwLayouts.Nodes.Find(Key, True).Length > 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Three tiers: Pro or Advanced enable every item; Basic enables page and series items but only
    ''' activation and default-page items for books; any other level leaves only the activate items
    ''' usable.
    ''' </summary>
    Private Sub UpdateMenusForLicenseLevel()
        Dim bIsFENDEVEXAvailable As Boolean
        Dim bIsFENDEVEXBasicAvailable As Boolean

        'Set Menu Permissions
        bIsFENDEVEXAvailable = False
        ' Each flag is reset to False before being passed to LicenseLevel, so every licence query
        ' starts from the same value.
        bIsFENDEVEXBasicAvailable = False
        If LicenseLevel(bIsFENDEVEXAvailable) = FENDEVEXLicense.FENDEVEXPro Or LicenseLevel(bIsFENDEVEXBasicAvailable) = FENDEVEXLicense.FENDEVEXAdvanced Then
            'Page Layout menu items
            Me.mnuNewPageLayout.Enabled = True
            Me.mnuPageLayoutsPaste.Enabled = True
            Me.mnuPageLayoutActivate.Enabled = True
            Me.mnuRenamePageLayout.Enabled = True
            Me.mnuMovePageLayout.Enabled = True
            Me.mnuCopyPageLayout.Enabled = True
            Me.mnuPastePageLayout.Enabled = True
            Me.mnuRemovePageLayout.Enabled = True
            'Series template menu items
            Me.mnuNewSeriesTemplate.Enabled = True
            Me.mnuSeriesLayoutsPaste.Enabled = True
            Me.mnuSeriesTemplateActivate.Enabled = True
            Me.mnuSeriesTemplateRename.Enabled = True
            Me.mnuSeriesTemplateMove.Enabled = True
            Me.mnuSeriesTemplateCopy.Enabled = True
            Me.mnuSeriesTemplatePaste.Enabled = True
            Me.mnuSeriesTemplateRemove.Enabled = True
            Me.mnuSeriesLayoutPageSetDefault.Enabled = True
            'Book layout menu items
            Me.mnuNewBookLayout.Enabled = True
            Me.mnuNewSection.Enabled = True
            Me.mnuRenameBookLayout.Enabled = True
            Me.mnuBookLayoutMove.Enabled = True
            Me.mnuBookLayoutCopy.Enabled = True
            Me.mnuBookLayoutPaste.Enabled = True
            Me.mnuRemoveBookLayout.Enabled = True
            'Section menu items
            Me.mnuSectionNewTemplate.Enabled = True
            Me.mnuRenameSection.Enabled = True
            Me.mnuSectionMove.Enabled = True
            Me.mnuSectionCopy.Enabled = True
            Me.mnuSectionPaste.Enabled = True
            Me.mnuRemoveSection.Enabled = True
            Me.mnuSectionProperties.Enabled = True
            'Template menu items
            Me.mnuActivateTemplate.Enabled = True
            Me.mnuRenameTemplate.Enabled = True
            Me.mnuTemplateMove.Enabled = True
            Me.mnuTemplateCopy.Enabled = True
            Me.mnuTemplatePaste.Enabled = True
            Me.mnuRemoveTemplate.Enabled = True
            Me.mnuTemplatePageSetDefault.Enabled = True

        Else
            bIsFENDEVEXBasicAvailable = False
            ' The Basic check runs only after the Pro/Advanced test failed, so a higher tier never
            ' reaches this branch.
            If LicenseLevel(bIsFENDEVEXBasicAvailable) = FENDEVEXLicense.FENDEVEXBasic Then
                'Page Layout menu items
                Me.mnuNewPageLayout.Enabled = True
                Me.mnuPageLayoutsPaste.Enabled = True
                Me.mnuPageLayoutActivate.Enabled = True
                Me.mnuRenamePageLayout.Enabled = True
                Me.mnuMovePageLayout.Enabled = True
                Me.mnuCopyPageLayout.Enabled = True
                Me.mnuPastePageLayout.Enabled = True
                Me.mnuRemovePageLayout.Enabled = True
                'Series template menu items
                Me.mnuNewSeriesTemplate.Enabled = True
                Me.mnuSeriesLayoutsPaste.Enabled = True
                Me.mnuSeriesTemplateActivate.Enabled = True
                Me.mnuSeriesTemplateRename.Enabled = True
                Me.mnuSeriesTemplateMove.Enabled = True
                Me.mnuSeriesTemplateCopy.Enabled = True
                Me.mnuSeriesTemplatePaste.Enabled = True
                Me.mnuSeriesTemplateRemove.Enabled = True
                Me.mnuSeriesLayoutPageSetDefault.Enabled = True
                'Book layout menu items
                Me.mnuNewBookLayout.Enabled = False
                Me.mnuNewSection.Enabled = False
                Me.mnuRenameBookLayout.Enabled = False
                Me.mnuBookLayoutMove.Enabled = False
                Me.mnuBookLayoutCopy.Enabled = False
                Me.mnuBookLayoutPaste.Enabled = False
                Me.mnuRemoveBookLayout.Enabled = False
                'Section menu items
                Me.mnuSectionNewTemplate.Enabled = False
                Me.mnuRenameSection.Enabled = False
                Me.mnuSectionMove.Enabled = False
                Me.mnuSectionCopy.Enabled = False
                Me.mnuSectionPaste.Enabled = False
                Me.mnuRemoveSection.Enabled = False
                Me.mnuSectionProperties.Enabled = False
                'Template menu items
                Me.mnuActivateTemplate.Enabled = True
                Me.mnuRenameTemplate.Enabled = False
                Me.mnuTemplateMove.Enabled = False
                Me.mnuTemplateCopy.Enabled = False
                Me.mnuTemplatePaste.Enabled = False
                Me.mnuRemoveTemplate.Enabled = False
                Me.mnuTemplatePageSetDefault.Enabled = True

            Else
                'Page Layout menu items
                Me.mnuNewPageLayout.Enabled = False
                Me.mnuPageLayoutsPaste.Enabled = False
                Me.mnuPageLayoutActivate.Enabled = True
                Me.mnuRenamePageLayout.Enabled = False
                Me.mnuMovePageLayout.Enabled = False
                Me.mnuCopyPageLayout.Enabled = False
                Me.mnuPastePageLayout.Enabled = False
                Me.mnuRemovePageLayout.Enabled = False
                'Series template menu items
                Me.mnuNewSeriesTemplate.Enabled = False
                Me.mnuSeriesLayoutsPaste.Enabled = False
                Me.mnuSeriesTemplateActivate.Enabled = True
                Me.mnuSeriesTemplateRename.Enabled = False
                Me.mnuSeriesTemplateMove.Enabled = False
                Me.mnuSeriesTemplateCopy.Enabled = False
                Me.mnuSeriesTemplatePaste.Enabled = False
                Me.mnuSeriesTemplateRemove.Enabled = False
                Me.mnuSeriesLayoutPageSetDefault.Enabled = False
                'Book layout menu items
                Me.mnuNewBookLayout.Enabled = False
                Me.mnuNewSection.Enabled = False
                Me.mnuRenameBookLayout.Enabled = False
                Me.mnuBookLayoutMove.Enabled = False
                Me.mnuBookLayoutCopy.Enabled = False
                Me.mnuBookLayoutPaste.Enabled = False
                Me.mnuRemoveBookLayout.Enabled = False
                'Section menu items
                Me.mnuSectionNewTemplate.Enabled = False
                Me.mnuRenameSection.Enabled = False
                Me.mnuSectionMove.Enabled = False
                Me.mnuSectionCopy.Enabled = False
                Me.mnuSectionPaste.Enabled = False
                Me.mnuRemoveSection.Enabled = False
                Me.mnuSectionProperties.Enabled = False
                'Template menu items
                Me.mnuActivateTemplate.Enabled = True
                Me.mnuRenameTemplate.Enabled = False
                Me.mnuTemplateMove.Enabled = False
                Me.mnuTemplateCopy.Enabled = False
                Me.mnuTemplatePaste.Enabled = False
                Me.mnuRemoveTemplate.Enabled = False
                Me.mnuTemplatePageSetDefault.Enabled = False

            End If

        End If


    End Sub
    Private Function LayoutIsBeingEdited() As Boolean
        On Error GoTo Exception_Handler

        'Editor interface
        Dim pEd As IEditor
        Dim pID As UID

        ' The default is False, so any path that leaves early without an explicit return reports
        ' no edit session.
        LayoutIsBeingEdited = False
        'Get the ArcObject Editor object
        pID = New UID
        ' The editor extension is looked up by its ProgID wrapped in a UID.
        pID.Value = "esriEditor.editor"
        pEd = m_application.FindExtensionByCLSID(pID)
        'Check if edits are being made
        If pEd.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateEditing Then
            Return True
        End If

        ' Exit Function keeps normal flow from running into the error handler. Any error, such as
        ' the extension lookup returning Nothing, lands below and yields False.
        Exit Function
Exception_Handler:
        Return False
    End Function

    ''' <summary>
    ''' Walks PrevNode until it runs out and returns the last node reached; a node without earlier
    ''' siblings is returned unchanged. The argument must not be Nothing.
    ''' </summary>
    Private Function FirstSibling(ByVal t As System.Windows.Forms.TreeNode) As TreeNode
        Dim result As TreeNode
        Do
            result = t
            t = t.PrevNode
        Loop While Not (t Is Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Mirror of FirstSibling, walking NextNode to the final sibling at the same level.
    ''' </summary>
    Private Function LastSibling(ByVal t As System.Windows.Forms.TreeNode) As TreeNode
        Dim result As TreeNode
        Do
            result = t
            t = t.NextNode
        Loop While Not (t Is Nothing)
        Return result
    End Function
    ''' <summary>
    ''' Permission is judged from m_pCurrentNode rather than e.Node, relying on AfterSelect having
    ''' recorded the node first. Only page layouts, series layouts, books, sections and section
    ''' templates can be relabelled; empty cases leave the edit allowed.
    ''' </summary>
    Private Sub tvwLayouts_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
        Select Case m_pCurrentNode.ImageIndex
            Case 1  'PageLayouts
                e.CancelEdit = True
            Case 2  'PageLayout
            Case 3  'SeriesLayouts
                e.CancelEdit = True
            Case 4  'SeriesLayout
            Case 5  'BookLayouts
                e.CancelEdit = True
            Case 6  'Book
            Case 7  'Section
            Case 8  'SectionTemplate
            Case 9  'SeriesLayoutPage
                e.CancelEdit = True
            Case 10  'SectionTemplatePage
                e.CancelEdit = True
        End Select

    End Sub

    Private Sub tvwLayouts_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
        Dim Label As String

        ' The stored name must not carry the display suffix added to the active node, so "
        ' (Active)" is removed for that node only.
        Label = e.Label
        If m_pCurrentNode.Name = g_pActiveNodeKey Then
            Label = Replace(Label, " (Active)", "")
        End If
        Label = Trim(Label)

        ' An empty or whitespace-only label cancels the edit, so the node keeps its previous text
        ' and no manager is called.
        If Label = "" Then
            e.CancelEdit = True
            Exit Sub
        End If

        Select Case m_pCurrentNode.ImageIndex
            Case 1  'PageLayouts
                e.CancelEdit = True
            Case 2  'PageLayout
                ' Managers are addressed by the node's Name, which holds the manager key, so
                ' renaming changes only the display name and not the key.
                m_FENDEVEXPageLayoutManager.Rename(m_pCurrentNode.Name, Label)
                If m_pCurrentNode.Name = g_pActiveNodeKey Then
                    ' Renaming the active node rebuilds the tree so the " (Active)" suffix and
                    ' bold font are applied to the new name. Other nodes simply keep the edited
                    ' text.
                    RefreshTreeView()
                End If
            Case 3  'SeriesLayouts
                e.CancelEdit = True
            Case 4  'SeriesLayout
                m_FENDEVEXSeriesLayoutManager.Rename(m_pCurrentNode.Name, Label)
                If m_pCurrentNode.Name = g_pActiveNodeKey Then
                    RefreshTreeView()
                End If
            Case 5  'BookLayouts
                e.CancelEdit = True
            Case 6  'Book
                ' Book, section and template renames go to the book manager. Only the template
                ' case rebuilds when it is the active layout.
                m_FENDEVEXBookLayoutManager.RenameBook(m_pCurrentNode.Name, Label)
            Case 7  'Section
                m_FENDEVEXBookLayoutManager.RenameSection(m_pCurrentNode.Name, Label)
            Case 8  'SectionTemplate
                m_FENDEVEXBookLayoutManager.RenameTemplate(m_pCurrentNode.Name, Label)
                If m_pCurrentNode.Name = g_pActiveNodeKey Then
                    RefreshTreeView()
                End If
            Case 9  'SeriesLayoutPage
                e.CancelEdit = True
            Case 10  'SectionTemplatePage
                e.CancelEdit = True

        End Select

    End Sub
    Private Sub tvwLayouts_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' Keeps the cached current node and key in step with the user's selection. Unlike
        ' SetCurrent, the public CurrentNode properties are not updated here.
        m_pCurrentNode = e.Node
        m_pCurrentNodeKey = e.Node.Name

    End Sub
End Class
