' Handles the context-menu actions of the layouts tree: reordering page layouts, creating books,
' sections, page layouts and series templates, activating a layout, pasting a copied layout, and
' removing books, sections, page layouts and section templates. Each handler hands the work to the
' page layout, series layout or book layout manager, passing tree node names as keys, and then
' calls RefreshTreeView so the tree reflects the managers' new state. m_pCurrentNode and
' m_pCurrentNodeKey track the node the menu acts on, g_pActiveNodeKey tracks the active layout,
' and m_pCopyFromPageLayout holds the paste source. The remove handlers keep at least one layout
' in the document, and when the active layout goes away they activate a replacement before
' refreshing.
#Region "Imports"
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports FENDEVEXPageLayouts
Imports FENDEVEXSeriesLayouts
Imports FENDEVEXBookLayouts
Imports FENDEVEXKey
Imports FENDEVEXMapSeries
Imports ESRI.ArcGIS.Geometry
Imports FENDEVEXThemes
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports FENDEVEXLocator
Imports FENDEVEXGeoText
Imports FENDEVEXSeriesText
Imports FENDEVEXSeriesIndex
Imports FENDEVEXPageIndex
Imports FENDEVEXDynamicLegend
Imports FENDEVEXAnchor
Imports FENDEVEXDetailFrame
#End Region
Partial Public Class TOCWindow

#Region "TreeView Menu Events"
    ''' <summary>
    ''' Sends the selected page layout's key to the manager with the top-move option, then rebuilds
    ''' the tree so the new order is shown.
    ''' </summary>
    Public Sub mnuMovePageLayoutTop_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.m_FENDEVEXPageLayoutManager.MoveLayout(Me.m_pCurrentNodeKey, FENDEVEXPageLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Top)
        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' Same as the top move, but the manager is asked to shift the layout by a single place.
    ''' </summary>
    Public Sub mnuMovePageLayoutUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.m_FENDEVEXPageLayoutManager.MoveLayout(Me.m_pCurrentNodeKey, FENDEVEXPageLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
        RefreshTreeView()
    End Sub
    Public Sub mnuNewBookLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXBookLayoutManager.AddNewBook()
        RefreshTreeView()
    End Sub
    Public Sub mnuNewPageLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXPageLayoutManager.AddNew()
        RefreshTreeView()
    End Sub
    ''' <summary>
    ''' The selected node's Name is passed as the key the new section is created under.
    ''' </summary>
    Public Sub mnuNewSection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXBookLayoutManager.AddNewSection(Me.m_pCurrentNode.Name)
        RefreshTreeView()
    End Sub
    Public Sub mnuNewSeriesTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        m_FENDEVEXSeriesLayoutManager.AddNew()
        RefreshTreeView()
    End Sub
    Public Sub mnuPageLayoutsPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Forwards to the paste handler with the paste menu item as sender, so both menu entries
        ' share one paste path.
        mnuPastePageLayout_Click(mnuPastePageLayout, New System.EventArgs)
    End Sub
    Public Sub mnuPageLayoutActivate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The guards run in order: an unknown active key, the selected layout already being
        ' active, then an open edit session. Only when all of them pass does the switch happen.
        If g_pActiveNodeKey = "" Then
            MsgBox("Unable to determine which layout is currently active!" & vbNewLine & "Please save and reopen MXD", MsgBoxStyle.Critical, "Restart ArcMap")
        ElseIf m_pCurrentNodeKey = g_pActiveNodeKey Then
            MsgBox("Page is already active!", MsgBoxStyle.Information, "Already Active")
        ElseIf LayoutIsBeingEdited() = True Then
            MsgBox("You must stop editing before changing the active layout!", MsgBoxStyle.Critical, "Stop Editing Session")
        Else
            ' The element grid lists the old layout's elements, so the cached selection and the
            ' rows are dropped here and rebuilt at the end for the new layout.
            If PanelSelriNexElements.Visible = True Then
                m_pSelriNexElements = Nothing
                DataGridElementList.Rows.Clear()
            End If
            Dim pMouseCursor As IMouseCursor
            pMouseCursor = New MouseCursor
            Dim node As System.Windows.Forms.TreeNode
            ' Find with searchAllChildren True returns every match; the first is taken, so the
            ' active key must exist somewhere in the tree.
            node = tvwLayouts.Nodes.Find(g_pActiveNodeKey, True)(0)
            ' The active layout is written back to its manager before switching. The parent node's
            ' name picks the manager: "PageLayouts" or "SeriesLayouts", and anything else is
            ' treated as a section template in the book manager.
            If node.Parent.Name = "PageLayouts" Then
                pMouseCursor.SetCursor(2)
                m_application.StatusBar.Message(0) = "Saving Current Layout..."
                m_FENDEVEXPageLayoutManager.Update(g_pActiveNodeKey)
            ElseIf node.Parent.Name = "SeriesLayouts" Then
                pMouseCursor.SetCursor(2)
                m_application.StatusBar.Message(0) = "Saving Current Series Template..."
                m_FENDEVEXSeriesLayoutManager.Update(g_pActiveNodeKey)
            Else
                pMouseCursor.SetCursor(2)
                m_application.StatusBar.Message(0) = "Saving Current Section Template..."
                m_FENDEVEXBookLayoutManager.UpdateTemplate(g_pActiveNodeKey)
            End If
            'Marks old Active Node the NOT Active Font
            pMouseCursor.SetCursor(2)
            m_application.StatusBar.Message(0) = "Activating Layout..."
            ' Every node is unbolded, and the old active node loses its " (Active)" suffix before
            ' the selected node gets the bold font and the suffix.
            UnboldAllNodes()
            node.Text = Replace(node.Text, " (Active)", "")
            m_pCurrentNode.NodeFont = New Font(tvwLayouts.Font, FontStyle.Bold)
            m_pCurrentNode.Text &= " (Active)"
            ' Activation is sent to the page layout manager and ActiveNodeType is set to
            ' "PageLayout" here, whatever kind of node is selected.
            m_FENDEVEXPageLayoutManager.Activate(m_pCurrentNode.Name)
            g_pActiveNodeKey = m_pCurrentNode.Name
            ' ActiveNodeName takes the text after the suffix is added, so it ends in " (Active)".
            ActiveNodeName = m_pCurrentNode.Text
            ActiveNodeType = "PageLayout"
            If PanelSelriNexElements.Visible = True Then
                RefreshSelriNexElementList()
            End If
        End If

    End Sub
    Public Sub mnuPastePageLayout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' With no copy source recorded there is nothing to paste, so the handler returns before
        ' touching the cursor or the status bar.
        If m_pCopyFromPageLayout = "" Then
            Exit Sub
        End If

        Dim pPageLayout As IPageLayout
        Dim pMouseCur As IMouseCursor
        pMouseCur = New MouseCursorClass
        pMouseCur.SetCursor(2)
        m_application.StatusBar.Message(0) = "Copying Layout..."

        Dim pNodeName As String
        ' When the source is the active layout its text carries the marker, which is stripped so
        ' the pasted copy does not look active: "Site Plan (Active)" becomes "Site Plan".
        If tvwLayouts.Nodes.Find(m_pCopyFromPageLayout, True)(0).Name = g_pActiveNodeKey Then
            pNodeName = Replace(tvwLayouts.Nodes.Find(m_pCopyFromPageLayout, True)(0).Text, " (Active)", "")
        Else
            pNodeName = tvwLayouts.Nodes.Find(m_pCopyFromPageLayout, True)(0).Text
        End If

        ' For the active source the copy is taken from the document's live PageLayout through
        ' IObjectCopy, so the new entry is a separate object from the one on screen.
        If tvwLayouts.Nodes.Find(m_pCopyFromPageLayout, True)(0).Name = g_pActiveNodeKey Then
            Dim pMxDoc As IMxDocument
            pMxDoc = m_application.Document
            pPageLayout = pMxDoc.PageLayout
            Dim pObjectCopy As IObjectCopy
            pObjectCopy = New ObjectCopy
            pPageLayout = pObjectCopy.Copy(pPageLayout)
        Else
            ' Other sources are copied by the manager that owns them, chosen by node type; an
            ' unrecognised type ends the paste without adding anything.
            If GetNodeType(m_pCopyFromPageLayout) = "PageLayout" Then
                pPageLayout = m_FENDEVEXPageLayoutManager.Copy(m_pCopyFromPageLayout)
            ElseIf GetNodeType(m_pCopyFromPageLayout) = "SeriesLayout" Then
                pPageLayout = m_FENDEVEXSeriesLayoutManager.Copy(m_pCopyFromPageLayout)
            ElseIf GetNodeType(m_pCopyFromPageLayout) = "SectionTemplate" Then
                pPageLayout = m_FENDEVEXBookLayoutManager.CopyTemplate(m_pCopyFromPageLayout)
            Else
                Exit Sub
            End If
        End If
        ' Whatever the source type, the copy is added to the page layout manager under the
        ' source's name.
        m_FENDEVEXPageLayoutManager.Add(pPageLayout, pNodeName)
        RefreshTreeView()
        m_application.StatusBar.Message(0) = ""
    End Sub
    Public Sub mnuRemoveBookLayout_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Dim result As Object = MsgBox("This operation can not be undone!" & vbNewLine & vbNewLine & "Remove selected Map Book?", MsgBoxStyle.YesNo, "Can't Undo")
        If result = MsgBoxResult.Yes Then
            ' The counts are summed across all three managers to get the total number of layouts
            ' in the document.
            Dim pTotalPageLayoutCount As Object = m_FENDEVEXPageLayoutManager.Count
            Dim pTotalSeriesLayoutCount As Object = m_FENDEVEXSeriesLayoutManager.Count
            Dim pTotalTemplateCount As Object = m_FENDEVEXBookLayoutManager.AllTemplateCount
            Dim pTotalCount As Object = pTotalPageLayoutCount + pTotalSeriesLayoutCount + pTotalTemplateCount
            Dim pTemplateCount As Integer = 0
            ' Adds up the template counts of every section in this book, giving how many layouts
            ' the removal would delete.
            Dim pSectionKeys As Collection = m_FENDEVEXBookLayoutManager.SectionKeys(m_pCurrentNode.Name)
            Dim s As Integer
            Dim pSectionKey As String
            For s = 1 To pSectionKeys.Count
                pSectionKey = pSectionKeys(s)
                pTemplateCount = pTemplateCount + m_FENDEVEXBookLayoutManager.TemplateCount(pSectionKey)
            Next

            ' If the book holds every layout, for example 0 page layouts, 0 series layouts and 3
            ' templates all in this book (3 = 3), a default page layout is added before the
            ' removal. That makes Keys(1) a valid key to activate afterwards.
            If pTotalCount = pTemplateCount Then
                MsgBox("There must always be at least one layout in document!" & vbNewLine & vbNewLine & "Creating default layout.", MsgBoxStyle.Information, "Creating Default Layout")

                m_FENDEVEXPageLayoutManager.AddNew()
                m_FENDEVEXBookLayoutManager.RemoveBook(m_pCurrentNode.Name)
                Dim pKey As String = m_FENDEVEXPageLayoutManager.Keys(1)
                m_FENDEVEXPageLayoutManager.Activate(pKey)
                g_pActiveNodeKey = pKey
                m_pCurrentNodeKey = pKey
                RefreshTreeView()
                Exit Sub
            End If

            Dim pAllTemplateKeys As Collection
            pAllTemplateKeys = m_FENDEVEXBookLayoutManager.AllTemplateKeys

            Dim pNewKey As String = ""
            Dim pIsBackNeeded As Boolean = False
            ' A replacement for the active layout is needed only when the active node is a section
            ' template whose section belongs to the book being removed.
            If ActiveNodeType = "SectionTemplate" Then
                If m_pCurrentNode.Name = m_FENDEVEXBookLayoutManager.ParentBookKey(m_FENDEVEXBookLayoutManager.ParentSectionKey(g_pActiveNodeKey)) Then
                    pIsBackNeeded = True
                End If
            End If

            Dim m As Integer
            Dim strTemplateKey As String
            Dim pBookKey As String
            ' Takes the first template, in manager order, whose section belongs to a different
            ' book as the candidate replacement.
            For m = 1 To pAllTemplateKeys.Count
                strTemplateKey = pAllTemplateKeys(m)
                pBookKey = m_FENDEVEXBookLayoutManager.ParentBookKey(m_FENDEVEXBookLayoutManager.ParentSectionKey(strTemplateKey))
                If pBookKey <> m_pCurrentNode.Name Then
                    pNewKey = pAllTemplateKeys(m)
                    Exit For
                End If
            Next

            If pIsBackNeeded = True Then
                ' With no template left outside the book, the first page layout is chosen, then
                ' the first series layout. The counts were read before the removal, so they still
                ' reflect the original document.
                If pNewKey = "" Then    'No template without current node as parent found
                    m_FENDEVEXBookLayoutManager.RemoveBook(m_pCurrentNode.Name)
                    If pTotalPageLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXPageLayoutManager.Keys(1)
                        m_FENDEVEXPageLayoutManager.Activate(pNewKey)
                    ElseIf pTotalSeriesLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXSeriesLayoutManager.Keys(1)
                        m_FENDEVEXSeriesLayoutManager.Activate(pNewKey)
                    End If
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                Else                    'Template without current node as parent found
                    m_FENDEVEXBookLayoutManager.RemoveBook(m_pCurrentNode.Name)
                    m_FENDEVEXBookLayoutManager.ActivateTemplate(pNewKey)
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                End If
            Else                    'Active Nodes parent is not being removed
                ' The active layout lies outside this book, so only the selection moves, to the
                ' book node's parent, and the active key stays as it was.
                m_FENDEVEXBookLayoutManager.RemoveBook(m_pCurrentNode.Name)
                m_pCurrentNodeKey = m_pCurrentNode.Parent.Name
                RefreshTreeView()
            End If

        Else
            Exit Sub
        End If

    End Sub
    Public Sub mnuRemovePageLayout_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)

        ' The counts are read before the confirmation, and all later branches use these
        ' pre-removal values.
        Dim pTotalPageLayoutCount As Object = m_FENDEVEXPageLayoutManager.Count
        Dim pTotalSeriesLayoutCount As Object = m_FENDEVEXSeriesLayoutManager.Count
        Dim pTotalTemplateCount As Object = m_FENDEVEXBookLayoutManager.AllTemplateCount
        Dim pTotalCount As Object = pTotalPageLayoutCount + pTotalSeriesLayoutCount + pTotalTemplateCount

        Dim pNewKey As String
        Dim pPageKeys As Collection
        Dim result As Object = MsgBox("This operation can not be undone!" & vbNewLine & vbNewLine & "Remove Selected Layout?", MsgBoxStyle.YesNo, "Can't Undo")
        If result = MsgBoxResult.Yes Then
            ' A total of 1 means this is the only layout anywhere. The default is added first so
            ' the document never has zero layouts, and after the removal Keys(1) is that default.
            If pTotalCount = 1 Then
                MsgBox("There must always be at least one layout in document!" & vbNewLine & vbNewLine & "Creating default layout.", MsgBoxStyle.Information, "Creating Default Layout")
                m_FENDEVEXPageLayoutManager.AddNew()
                Call m_FENDEVEXPageLayoutManager.Remove(m_pCurrentNode.Name)
                pNewKey = m_FENDEVEXPageLayoutManager.Keys(1)
                m_FENDEVEXPageLayoutManager.Activate(pNewKey)
                g_pActiveNodeKey = pNewKey
                m_pCurrentNodeKey = pNewKey
                RefreshTreeView()
                Exit Sub
            Else
                ' Picks the first page layout other than the one being removed. pNewKey has no
                ' initializer, so if none is found it stays Nothing, and Nothing compares equal to
                ' "" in the checks below.
                pPageKeys = m_FENDEVEXPageLayoutManager.Keys        'Determines highest parent layout that is not currently being removed
                Dim i As Integer
                For i = 1 To pPageKeys.Count
                    If pPageKeys(i) <> m_pCurrentNode.Name Then
                        pNewKey = pPageKeys(i)
                        Exit For
                    End If
                Next
            End If

            ' Removing the active layout needs a replacement: another page layout if found,
            ' otherwise the first series layout, otherwise the first section template.
            If m_pCurrentNode.Name = g_pActiveNodeKey Then
                If pNewKey = "" Then
                    m_FENDEVEXPageLayoutManager.Remove(m_pCurrentNode.Name)
                    If pTotalSeriesLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXSeriesLayoutManager.Keys(1)
                        m_FENDEVEXSeriesLayoutManager.Activate(pNewKey)
                    ElseIf pTotalTemplateCount > 0 Then
                        pNewKey = m_FENDEVEXBookLayoutManager.AllTemplateKeys(1)
                        m_FENDEVEXBookLayoutManager.ActivateTemplate(pNewKey)
                    End If
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                Else
                    m_FENDEVEXPageLayoutManager.Remove(m_pCurrentNode.Name)
                    m_FENDEVEXPageLayoutManager.Activate(pNewKey)
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                End If
            Else
                ' A layout that is not active is removed without changing the active key; only the
                ' selection moves to the replacement key, or to the first series layout or section
                ' template when no other page layout exists.
                m_FENDEVEXPageLayoutManager.Remove(m_pCurrentNode.Name)
                If pNewKey = "" Then
                    If pTotalSeriesLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXSeriesLayoutManager.Keys(1)
                    ElseIf pTotalTemplateCount > 0 Then
                        pNewKey = m_FENDEVEXBookLayoutManager.AllTemplateKeys(1)
                    End If
                End If
                m_pCurrentNodeKey = pNewKey
                RefreshTreeView()
            End If


        Else
            Exit Sub

        End If
    End Sub
    Public Sub mnuRemoveSection_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Dim result As Object = MsgBox("This operation can not be undone!" & vbNewLine & vbNewLine & "Remove selected Section?", MsgBoxStyle.YesNo, "Can't Undo")
        If result = MsgBoxResult.Yes Then
            Dim pTotalPageLayoutCount As Object = m_FENDEVEXPageLayoutManager.Count
            Dim pTotalSeriesLayoutCount As Object = m_FENDEVEXSeriesLayoutManager.Count
            Dim pTotalTemplateCount As Object = m_FENDEVEXBookLayoutManager.AllTemplateCount
            Dim pTotalCount As Object = pTotalPageLayoutCount + pTotalSeriesLayoutCount + pTotalTemplateCount
            ' The section holds every layout when its template count equals the document total. A
            ' default page layout is then created before the section is removed, as in the other
            ' remove handlers.
            If pTotalCount = m_FENDEVEXBookLayoutManager.TemplateCount(m_pCurrentNode.Name) Then
                MsgBox("There must always be at least one layout in document!" & vbNewLine & vbNewLine & "Creating default layout.", MsgBoxStyle.Information, "Creating Default Layout")

                m_FENDEVEXPageLayoutManager.AddNew()
                m_FENDEVEXBookLayoutManager.RemoveSection(m_pCurrentNode.Name)
                Dim pDefaultKey As String = m_FENDEVEXPageLayoutManager.Keys(1)
                m_FENDEVEXPageLayoutManager.Activate(pDefaultKey)
                g_pActiveNodeKey = pDefaultKey
                m_pCurrentNodeKey = pDefaultKey
                RefreshTreeView()
                Exit Sub
            End If

            Dim pParentBookKey As String
            pParentBookKey = m_FENDEVEXBookLayoutManager.ParentBookKey(m_pCurrentNode.Name)
            Dim pAllTemplateKeys As Collection
            pAllTemplateKeys = m_FENDEVEXBookLayoutManager.AllTemplateKeys
            Dim pNewKey As String = ""
            Dim i As Integer
            Dim pKey As String
            ' The replacement is the first template, in manager order, whose parent section is not
            ' the one being removed.
            For i = 1 To pAllTemplateKeys.Count
                pKey = pAllTemplateKeys(i)
                If m_FENDEVEXBookLayoutManager.ParentSectionKey(pKey) <> m_pCurrentNode.Name Then
                    pNewKey = pAllTemplateKeys(i)
                    Exit For
                End If
            Next

            ' pAllTemplateKeys is reused for this section's own templates. Each one is looked up
            ' in the tree and compared with the active key to decide whether a new active layout
            ' is needed.
            pAllTemplateKeys = m_FENDEVEXBookLayoutManager.TemplateKeys(m_pCurrentNode.Name)
            Dim pIsBackNeeded As Boolean = False
            Dim strKey As String
            Dim pTVNode As System.Windows.Forms.TreeNode
            For i = 1 To pAllTemplateKeys.Count
                strKey = pAllTemplateKeys(i)
                pTVNode = tvwLayouts.Nodes.Find(strKey, True)(0)
                If pTVNode.Name = g_pActiveNodeKey Then
                    pIsBackNeeded = True
                End If
            Next

            If pIsBackNeeded = True Then
                ' No template survives in other sections, so the first page layout is used, then
                ' the first series layout. Both choices rely on counts taken before the removal.
                If pNewKey = "" Then
                    m_FENDEVEXBookLayoutManager.RemoveSection(m_pCurrentNode.Name)

                    If pTotalPageLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXPageLayoutManager.Keys(1)
                        m_FENDEVEXPageLayoutManager.Activate(pNewKey)
                    ElseIf pTotalSeriesLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXSeriesLayoutManager.Keys(1)
                        m_FENDEVEXSeriesLayoutManager.Activate(pNewKey)
                    End If
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                Else
                    m_FENDEVEXBookLayoutManager.RemoveSection(m_pCurrentNode.Name)
                    m_FENDEVEXBookLayoutManager.ActivateTemplate(pNewKey)
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                End If
            Else
                ' None of the section's templates is active, so the section is removed and the
                ' selection moves to its parent node.
                m_FENDEVEXBookLayoutManager.RemoveSection(m_pCurrentNode.Name)
                m_pCurrentNodeKey = m_pCurrentNode.Parent.Name
                RefreshTreeView()
            End If
        Else
            Exit Sub
        End If
    End Sub
    Public Sub mnuRemoveTemplate_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Dim result As Object = MsgBox("This operation can not be undone!" & vbNewLine & vbNewLine & "Remove selected Section Template?", MsgBoxStyle.YesNo, "Can't Undo")
        If result = MsgBoxResult.Yes Then
            Dim pTotalPageLayoutCount As Object = m_FENDEVEXPageLayoutManager.Count
            Dim pTotalSeriesLayoutCount As Object = m_FENDEVEXSeriesLayoutManager.Count
            Dim pTotalTemplateCount As Object = m_FENDEVEXBookLayoutManager.AllTemplateCount
            Dim pTotalCount As Object = pTotalPageLayoutCount + pTotalSeriesLayoutCount + pTotalTemplateCount
            ' A total of 1 means this template is the document's only layout. The default page
            ' layout is added before the removal so Keys(1) is valid afterwards.
            If pTotalCount = 1 Then
                MsgBox("There must always be at least one layout in document!" & vbNewLine & vbNewLine & "Creating default layout.", MsgBoxStyle.Information, "Creating Default Layout")

                m_FENDEVEXPageLayoutManager.AddNew()
                m_FENDEVEXBookLayoutManager.RemoveTemplate(m_pCurrentNode.Name)
                Dim pDefaultKey As String = m_FENDEVEXPageLayoutManager.Keys(1)
                m_FENDEVEXPageLayoutManager.Activate(pDefaultKey)
                g_pActiveNodeKey = pDefaultKey
                m_pCurrentNodeKey = pDefaultKey
                RefreshTreeView()
                Exit Sub
            End If
            Dim pAllTemplateKeys As Collection
            pAllTemplateKeys = m_FENDEVEXBookLayoutManager.AllTemplateKeys
            Dim pNewKey As String = ""
            Dim i As Integer
            ' The replacement is the first template whose key differs from the one being removed,
            ' and it may come from any section or book.
            For i = 1 To pAllTemplateKeys.Count
                If pAllTemplateKeys(i) <> m_pCurrentNode.Name Then
                    pNewKey = pAllTemplateKeys(i)
                    Exit For
                End If
            Next
            If m_pCurrentNode.Name = g_pActiveNodeKey Then
                ' When the removed template was active and no other template exists, the first
                ' page layout is activated, then the first series layout.
                If pNewKey = "" Then
                    m_FENDEVEXBookLayoutManager.RemoveTemplate(m_pCurrentNode.Name)
                    If pTotalPageLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXPageLayoutManager.Keys(1)
                        m_FENDEVEXPageLayoutManager.Activate(pNewKey)
                    ElseIf pTotalSeriesLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXSeriesLayoutManager.Keys(1)
                        m_FENDEVEXSeriesLayoutManager.Activate(pNewKey)
                    End If
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                Else
                    m_FENDEVEXBookLayoutManager.RemoveTemplate(m_pCurrentNode.Name)
                    m_FENDEVEXBookLayoutManager.ActivateTemplate(pNewKey)
                    g_pActiveNodeKey = pNewKey
                    m_pCurrentNodeKey = pNewKey
                    RefreshTreeView()
                End If
            Else
                ' An inactive template is removed without changing the active key. Only
                ' m_pCurrentNodeKey is pointed at the replacement, or at a page or series layout
                ' key when no other template remains.
                m_FENDEVEXBookLayoutManager.RemoveTemplate(m_pCurrentNode.Name)
                If pNewKey = "" Then
                    If pTotalPageLayoutCount > 0 Then
                        pNewKey = m_FENDEVEXPageLayoutManager.Keys(1)
                    ElseIf pTotalTemplateCount > 0 Then
                        pNewKey = m_FENDEVEXSeriesLayoutManager.Keys(1)
                    End If
                End If
                m_pCurrentNodeKey = pNewKey
                RefreshTreeView()
            End If
        Else
            Exit Sub
        End If
    End Sub
#End Region
End Class
