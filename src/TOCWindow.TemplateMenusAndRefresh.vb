' Lets the user move section templates, set a template's default page and paste copied layouts
' into book sections, then redraws the layouts tree from the page, series and book layout
' managers. Each menu handler reads the selected node through m_pCurrentNode or m_pCurrentNodeKey,
' changes the book manager, and then calls RefreshTreeView. RefreshTreeView clears every node and
' rebuilds it, which is why bold marks, selection and the copy-source fields are all set again
' there. Page nodes are keyed as owner key & "Page" & n, and a single owner key & "Page$$MAX" node
' labelled "..." stands for every page past g_lListPagesMaximum. A later refresh normally marks
' the document dirty, but the first one does not.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports FENDEVEXExceptionHandler.HandledExceptionManager
Imports ESRI.ArcGIS.Editor
Imports FENDEVEXBookLayouts

Partial Public Class TOCWindow
    Inherits System.Windows.Forms.UserControl
    Implements IDockableWindowDef

    ''' <summary>
    ''' Each move handler passes the selected template key and a direction to the book manager, then
    ''' rebuilds the whole tree because nodes are never repositioned in place.
    ''' </summary>
    Public Sub mnuTemplateMoveDown_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
        RefreshTreeView()
    End Sub

    ''' <summary>
    ''' Same pattern as the move-down handler, with the top direction.
    ''' </summary>
    Public Sub mnuTemplateMoveTop_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Top)
        RefreshTreeView()
    End Sub

    ''' <summary>
    ''' Same pattern as the move-down handler, with the up direction.
    ''' </summary>
    Public Sub mnuTemplateMoveUp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        m_FENDEVEXBookLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
        RefreshTreeView()
    End Sub

    ''' <summary>
    ''' Expects the selected node to be a page node whose parent node is a section template, because
    ''' the template key is read from the parent and the page from the node's own key.
    ''' </summary>
    Public Sub mnuTemplatePageSetDefault_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        'verify license again
        If LicenseLevel() <> FENDEVEXLicense.FENDEVEXPro And LicenseLevel() <> FENDEVEXLicense.FENDEVEXAdvanced And LicenseLevel() <> FENDEVEXLicense.FENDEVEXBasic Then Exit Sub
        ' The item's Enabled state also gates the action, so a call that does not come from a
        ' click still respects it.
        If mnuTemplatePageSetDefault.Enabled = False Then Exit Sub

        Dim pTemplateKey As String
        Dim pPageKey As String
        Dim lPageNumber As Integer
        Dim pUID As UID
        Dim sInput As String
        Dim vPage As Object

        ' Page nodes are children of their template node, so the parent's key is the template key
        ' and the node's key is that key plus "Page" plus the page part.
        pTemplateKey = m_pCurrentNode.Parent.Name
        pPageKey = m_pCurrentNode.Name

        ' Only the active template can take a default page. An inactive one is made current and
        ' activated first, which is refused while the layout is being edited. The page key is then
        ' made current again so the selection returns to the page.
        If pTemplateKey <> g_pActiveNodeKey Then
            If LayoutIsBeingEdited() = True Then
                MsgBox("You must stop editing before changing the active layout!", vbCritical, "Stop Editing Session")
                Exit Sub
            End If

            SetCurrent(m_pCurrentNode.Parent.Name)
            Activate()
            SetCurrent(pPageKey)
        End If

        ' Stripping the prefix leaves the page part, for example "T1Page3" gives "3" and
        ' "T1Page$$MAX" gives "$$MAX".
        vPage = Replace(m_pCurrentNode.Name, pTemplateKey & "Page", "")
        If vPage = "$$MAX" Then

            sInput = ""
            ' The "..." node stands for pages beyond the listed maximum, so the number is asked
            ' for. The input box defaults to that maximum. Cancel, blank or non-numeric input, or a
            ' number below 1 or beyond Integer range, leaves everything unchanged.
            sInput = InputBox("Enter Page Number", "Display Page", g_lListPagesMaximum)
            sInput = Trim(sInput)

            If sInput = "" Then Exit Sub

            ' Values whose magnitude reaches Integer.MaxValue are rejected so CInt cannot
            ' overflow, for example "3e10". CInt rounds to even, so "2.5" gives 2, and "0.4" gives
            ' 0, which the next check rejects.
            If IsNumeric(sInput) = False OrElse Math.Abs(CDbl(sInput)) >= Integer.MaxValue Then Exit Sub

            lPageNumber = CInt(sInput)
            If lPageNumber < 1 Then Exit Sub

        Else
            ' A listed page node carries its number after the prefix, for example "T1Page7" gives
            ' 7.
            lPageNumber = CInt(Replace(m_pCurrentNode.Name, pTemplateKey & "Page", ""))
        End If


        ' The new default is stored first and the layout is then refreshed through the
        ' RefreshLayout command. If no command bar item has that UID, the refresh is skipped but
        ' the tree marks are still updated.
        m_FENDEVEXBookLayoutManager.SetTemplateDefaultPage(pTemplateKey, lPageNumber)

        pUID = New UID
        pUID.Value = "FENDEVEXLayoutsCmds.RefreshLayout"

        Dim cbItem As ICommandItem
        cbItem = m_application.Document.CommandBars.Find(pUID)

        If cbItem IsNot Nothing Then cbItem.Execute()

        ' Only the template and its default page stay bold. Reassigning Text makes the TreeView
        ' re-measure the label in the bold font. Find(...)(0) assumes the key exists, and an empty
        ' result raises an exception.
        Me.UnboldAllNodes()
        Dim nd As TreeNode = Me.tvwLayouts.Nodes.Find(m_pCurrentNode.Parent.Name, True)(0)
        nd.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
        nd.Text = nd.Text

        'Bold Page
        If lPageNumber > g_lListPagesMaximum Then
            ' Any page past the listed maximum is shown by the "..." node, so with a maximum of
            ' 10, page 25 bolds "T1Page$$MAX".
            nd = Me.tvwLayouts.Nodes.Find(pTemplateKey & "Page$$MAX", True)(0)
            nd.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
            nd.Text = nd.Text

        Else
            nd = Me.tvwLayouts.Nodes.Find(pTemplateKey & "Page" & lPageNumber, True)(0)
            nd.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
            nd.Text = nd.Text

        End If

    End Sub
    ''' <summary>
    ''' Adds a copy of the previously copied layout as a new template in the selected section, or in
    ''' the section that holds the selected template. An empty source key means nothing has been
    ''' copied.
    ''' </summary>
    Public Sub mnuTemplatePaste_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        ' If nothing has been copied then exit
        Dim lTemplateCount As Integer
        If (m_pCopyFromSectionTemplateLayout = "") Then Exit Sub

        ' The template count comes from the selected section, or from the parent section the
        ' manager reports for the selected node.
        If CurrentNodeType = "Section" Then
            lTemplateCount = m_FENDEVEXBookLayoutManager.TemplateCount(m_pCurrentNode.Name)
        Else
            Dim pParentSectionName As String
            pParentSectionName = m_FENDEVEXBookLayoutManager.ParentSectionKey(m_pCurrentNode.Name)
            lTemplateCount = m_FENDEVEXBookLayoutManager.TemplateCount(pParentSectionName)
        End If

        ' Without a Pro license a section may hold at most one template, so pasting into a section
        ' that already has one is refused.
        If lTemplateCount > 0 And (LicenseLevel() <> FENDEVEXLicense.FENDEVEXPro) Then
            MsgBox("A Pro license is required to add multiple templates to a section!" & vbCrLf & vbCrLf & "Please remove existing template before adding new template.", vbCritical, "Can't Add Template!")
            Exit Sub
        End If

        Dim pCursor As MouseCursorClass
        pCursor = New MouseCursorClass
        pCursor.SetCursor(2)
        m_application.StatusBar.Message(0) = "Copying Layout..."

        ' Get the duplicates of the page layout and the template (both have same name)
        Dim pName As String
        ' The new template takes the source node's label, with the " (Active)" suffix that
        ' RefreshTreeView appends to the active node removed.
        If tvwLayouts.Nodes.Find(m_pCopyFromSectionTemplateLayout, True)(0).Name = g_pActiveNodeKey Then
            pName = Replace(tvwLayouts.Nodes.Find(m_pCopyFromSectionTemplateLayout, True)(0).Text, " (Active)", "")
        Else
            pName = tvwLayouts.Nodes.Find(m_pCopyFromSectionTemplateLayout, True)(0).Text
        End If

        Dim pTemplateLayout As IPageLayout
        ' When the node keyed by m_pCopyFromPageLayout is the active one, the document's current
        ' page layout is cloned with ObjectCopy instead of asking a manager for a copy.
        If tvwLayouts.Nodes.Find(m_pCopyFromPageLayout, True)(0).Name = g_pActiveNodeKey Then
            Dim pMxDoc As IMxDocument
            pMxDoc = m_application.Document

            Dim pCurrentPageLayout As IPageLayout
            pCurrentPageLayout = pMxDoc.PageLayout

            Dim pObjectCopy As IObjectCopy
            pObjectCopy = New ObjectCopy

            pTemplateLayout = pObjectCopy.Copy(pCurrentPageLayout)
        Else
            ' Otherwise the copy comes from the manager that matches the source node's type. Any
            ' other type ends the paste without adding anything.
            If GetNodeType(m_pCopyFromSectionTemplateLayout) = "PageLayout" Then
                pTemplateLayout = m_FENDEVEXPageLayoutManager.Copy(m_pCopyFromSectionTemplateLayout)
            ElseIf GetNodeType(m_pCopyFromSectionTemplateLayout) = "SeriesLayout" Then
                pTemplateLayout = m_FENDEVEXSeriesLayoutManager.Copy(m_pCopyFromSectionTemplateLayout)
            ElseIf GetNodeType(m_pCopyFromSectionTemplateLayout) = "SectionTemplate" Then
                pTemplateLayout = m_FENDEVEXBookLayoutManager.CopyTemplate(m_pCopyFromSectionTemplateLayout)
            Else
                Exit Sub
            End If
        End If

        Dim pSectionName As String
        ' Pasting onto a template adds to that template's section, and pasting onto a section adds
        ' to it directly. Any other target discards the copy.
        If GetNodeType(m_pCurrentNode.Name) = "SectionTemplate" Then
            pSectionName = m_pCurrentNode.Parent.Name
        ElseIf GetNodeType(m_pCurrentNode.Name) = "Section" Then
            pSectionName = m_pCurrentNode.Name
        Else
            pTemplateLayout = Nothing
            Exit Sub
        End If

        m_FENDEVEXBookLayoutManager.AddTemplate(pSectionName, pTemplateLayout, pName)

        ' The rebuild also clears the copy-source fields, so a second paste needs a new copy
        ' first.
        RefreshTreeView()

        m_application.StatusBar.Message(0) = ""
    End Sub
    
    ''' <summary>
    ''' Rebuilds the tree in three root groups: page layouts, series layouts, and books with their
    ''' sections and templates. It then restores expansion, bolds and labels the active node,
    ''' selects the current node, clears the copy sources, refreshes the menus and marks the
    ''' document dirty.
    ''' </summary>
    Private Sub RefreshTreeView()
        Try
            Dim i As Integer

            Dim pMxDocument As IMxDocument
            Dim pDocumentDirty As IDocumentDirty

            Dim pPageLayoutKeys As Collection
            Dim pPageLayoutKey As String

            Dim pSeriesLayoutKeys As Collection
            Dim pSeriesLayoutKey As String

            Dim pTemplateKeys As Collection
            Dim pTemplateKey As String

            Dim pSectionKeys As Collection
            Dim pSectionKey As String

            Dim pBookKeys As Collection
            Dim pBookKey As String

            Dim pNode As TreeNode
            Dim pPageNames As Collection

            Dim pPageNo As Integer

            Dim pStartingPageNumber As Integer

            Dim pSectionTemplatePageKeys As Collection
            Dim sTemp As String
            Dim pSectionPageNumberLocal As Integer

            Dim pSectionPageArr() As String

            Dim pExpandedStatusCollection As Collection

            ' Expansion state is captured before Clear discards the nodes and is reapplied near
            ' the end. An early exit through RecoverFromUnknownActiveLayout skips reapplying it.
            pExpandedStatusCollection = New Collection
            pExpandedStatusCollection = RecordNodeExpandedStatus()

            tvwLayouts.Nodes.Clear()

            'PageLayout Header
            tvwLayouts.Nodes.Add("PageLayouts", "Page Layouts", 1, 1)
            tvwLayouts.Nodes.Find("PageLayouts", True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

            'PageLayout Items
            pPageLayoutKeys = m_FENDEVEXPageLayoutManager.Keys
            ' The manager key collections are 1-based, so the loops run from 1 to Count.
            For i = 1 To pPageLayoutKeys.Count
                pPageLayoutKey = pPageLayoutKeys.Item(i)
                tvwLayouts.Nodes.Find("PageLayouts", True)(0).Nodes.Add(pPageLayoutKey, m_FENDEVEXPageLayoutManager.Name(pPageLayoutKey), 2, 2)
                tvwLayouts.Nodes.Find(pPageLayoutKey, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
            Next i

            'SeriesLayout Header
            tvwLayouts.Nodes.Add("SeriesLayouts", "Map Series Layouts", 3, 3)
            tvwLayouts.Nodes.Find("SeriesLayouts", True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

            'SeriesLayout Items
            pSeriesLayoutKeys = m_FENDEVEXSeriesLayoutManager.Keys
            For i = 1 To pSeriesLayoutKeys.Count
                pSeriesLayoutKey = pSeriesLayoutKeys.Item(i)
                tvwLayouts.Nodes.Find("SeriesLayouts", True)(0).Nodes.Add(pSeriesLayoutKey, m_FENDEVEXSeriesLayoutManager.Name(pSeriesLayoutKey), 4, 4)
                tvwLayouts.Nodes.Find(pSeriesLayoutKey, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                ' Page children are listed only when g_bListPages is set. The default page number
                ' is read so the matching page node can be bolded.
                If g_bListPages = True Then
                    pPageNo = m_FENDEVEXSeriesLayoutManager.TemplateDefaultPage(pSeriesLayoutKey)
                    pPageNames = m_FENDEVEXSeriesLayoutManager.PartialTemplatePageNames(pSeriesLayoutKey, g_lListPagesMaximum)

                    If pPageNames IsNot Nothing Then
                        If pPageNames.Count >= 1 Then
                            For cc = 1 To pPageNames.Count
                                tvwLayouts.Nodes.Find(pSeriesLayoutKey, True)(0).Nodes.Add(pSeriesLayoutKey & "Page" & cc, pPageNames.Item(cc), 9, 9)
                                tvwLayouts.Nodes.Find(pSeriesLayoutKey & "Page" & cc, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                                ' A page is bolded only when it is the series' default page and
                                ' the series is the active layout.
                                If cc = pPageNo And g_pActiveNodeKey = pSeriesLayoutKey Then
                                    pNode = tvwLayouts.Nodes.Find(pSeriesLayoutKey & "Page" & cc, True)(0)
                                    pNode.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
                                    pNode.Text = pNode.Text
                                End If

                                ' When cc reaches the maximum, a "..." node is added and the loop
                                ' ends. With a maximum of 10, twelve names give Page1 to Page10
                                ' plus Page$$MAX. Exactly ten names also get the "..." node, and
                                ' fewer names get none.
                                If cc >= g_lListPagesMaximum Then
                                    tvwLayouts.Nodes.Find(pSeriesLayoutKey, True)(0).Nodes.Add(pSeriesLayoutKey & "Page$$MAX", "...", 9, 9)
                                    tvwLayouts.Nodes.Find(pSeriesLayoutKey & "Page$$MAX", True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                                    If pPageNo > g_lListPagesMaximum And g_pActiveNodeKey = pSeriesLayoutKey Then
                                        pNode = tvwLayouts.Nodes.Find(pSeriesLayoutKey & "Page$$MAX", True)(0)
                                        pNode.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
                                        pNode.Text = pNode.Text
                                    End If

                                    ' Leaves the page loop early, skipping the remaining names of
                                    ' this series.
                                    GoTo NextLayoutKey
                                End If
                            Next cc
NextLayoutKey:
                        End If
                    End If
                End If
            Next i

            'BookLayout Header
            tvwLayouts.Nodes.Add("BookLayouts", "Book Layouts", 5, 5)
            tvwLayouts.Nodes.Find("BookLayouts", True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

            'BookLayout/Section/Template Items
            pBookKeys = m_FENDEVEXBookLayoutManager.BookKeys
            ' Books hold sections and sections hold templates. All template nodes of a section are
            ' added before the page pass, because page nodes are attached under them.
            For b = 1 To pBookKeys.Count
                pBookKey = pBookKeys.Item(b)

                tvwLayouts.Nodes.Find("BookLayouts", True)(0).Nodes.Add(pBookKey, m_FENDEVEXBookLayoutManager.BookName(pBookKey), 6, 6)
                tvwLayouts.Nodes.Find(pBookKey, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                'Book Sections
                pSectionKeys = m_FENDEVEXBookLayoutManager.SectionKeys(pBookKey)
                For s = 1 To pSectionKeys.Count
                    pSectionKey = pSectionKeys.Item(s)

                    tvwLayouts.Nodes.Find(pBookKey, True)(0).Nodes.Add(pSectionKey, m_FENDEVEXBookLayoutManager.SectionName(pSectionKey), 7, 7)
                    tvwLayouts.Nodes.Find(pSectionKey, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                    'Section Templates
                    pTemplateKeys = m_FENDEVEXBookLayoutManager.TemplateKeys(pSectionKey)
                    For T = 1 To pTemplateKeys.Count
                        pTemplateKey = pTemplateKeys.Item(T)

                        tvwLayouts.Nodes.Find(pSectionKey, True)(0).Nodes.Add(pTemplateKey, m_FENDEVEXBookLayoutManager.TemplateName(pTemplateKey), 8, 8)
                        tvwLayouts.Nodes.Find(pTemplateKey, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                    Next T

                    'Book Pages
                    If g_bListPages = True Then
                        'Section Page and Default Pages from the SectionTemplate
                        pSectionTemplatePageKeys = m_FENDEVEXBookLayoutManager.SectionPageTemplateKeys(pSectionKey)
                        ' Each section page entry has the form templateKey$localPage. Its position
                        ' p in the section sets the displayed number, starting page + p - 1, so a
                        ' start of 5 makes the third entry 7.
                        pStartingPageNumber = m_FENDEVEXBookLayoutManager.SectionStartingPageNumber(pSectionKey)

                        ' Loop for each template on a section "list" the pages that it has associated with it
                        For T = 1 To pTemplateKeys.Count
                            pTemplateKey = pTemplateKeys.Item(T)
                            pPageNo = m_FENDEVEXBookLayoutManager.TemplateDefaultPage(pTemplateKey)
                            pPageNames = m_FENDEVEXBookLayoutManager.PartialTemplatePageNames(pTemplateKey, g_lListPagesMaximum)
                            ' Loop for each page in pSectionTemplatePageKeys add pages to the node
                            For p = 1 To pSectionTemplatePageKeys.Count

                                sTemp = pSectionTemplatePageKeys.Item(p)

                                ' Splitting on "$" requires that the template key part contains no
                                ' "$", or element 1 will not be the local page number.
                                pSectionPageArr = Split(sTemp, "$")

                                sTemp = pSectionPageArr(0)
                                pSectionPageNumberLocal = pSectionPageArr(1)

                                ' Entries whose local page number exceeds the page names retrieved
                                ' for the template are skipped. Entries belonging to other
                                ' templates are ignored by the next check.
                                If pSectionPageNumberLocal <= pPageNames.Count Then

                                    If pTemplateKey = sTemp Then
                                        ' For a name ending in ")", the text before the last "("
                                        ' minus the space is kept and the section number is
                                        ' appended. "Index Map (3)" has "(" at position 11, so
                                        ' Left keeps 9 characters and, at section page 6, shows
                                        ' "Index Map (6)".
                                        If Strings.Right(pPageNames(pSectionPageNumberLocal), 1) = ")" Then
                                            tvwLayouts.Nodes.Find(pTemplateKey, True)(0).Nodes.Add(pTemplateKey & "Page" & pSectionPageNumberLocal, Strings.Left(pPageNames(pSectionPageNumberLocal), InStrRev(pPageNames(pSectionPageNumberLocal), "(", , vbTextCompare) - 2) & " (" & pStartingPageNumber + p - 1 & ")", 10, 10)
                                            tvwLayouts.Nodes.Find(pTemplateKey & "Page" & pSectionPageNumberLocal, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                        Else
                                            ' Otherwise the last space-separated word is replaced,
                                            ' so "Page 3" keeps "Page" and becomes "Page (7)". A
                                            ' name without spaces shows only the section number.
                                            If InStr(1, CStr(pPageNames(pSectionPageNumberLocal)), " ", vbBinaryCompare) > 0 Then
                                                tvwLayouts.Nodes.Find(pTemplateKey, True)(0).Nodes.Add(pTemplateKey & "Page" & pSectionPageNumberLocal, Strings.Left(pPageNames(pSectionPageNumberLocal), InStrRev(pPageNames(pSectionPageNumberLocal), " ", , vbTextCompare) - 1) & " (" & pStartingPageNumber + p - 1 & ")", 10, 10)
                                                tvwLayouts.Nodes.Find(pTemplateKey & "Page" & pSectionPageNumberLocal, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                            Else
                                                tvwLayouts.Nodes.Find(pTemplateKey, True)(0).Nodes.Add(pTemplateKey & "Page" & pSectionPageNumberLocal, CStr(pStartingPageNumber + p - 1), 10, 10)
                                                tvwLayouts.Nodes.Find(pTemplateKey & "Page" & pSectionPageNumberLocal, True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu
                                            End If
                                        End If

                                        ' Bolds the template's default page only when this
                                        ' template is the active layout.
                                        If pSectionPageNumberLocal = pPageNo And g_pActiveNodeKey = pTemplateKey Then
                                            pNode = tvwLayouts.Nodes.Find(pTemplateKey & "Page" & pSectionPageNumberLocal, True)(0)
                                            pNode.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
                                            pNode.Text = pNode.Text
                                        End If

                                        ' Once the local page number reaches the maximum, the
                                        ' "..." node is added and bolded if the active template's
                                        ' default page lies beyond the maximum. The rest of this
                                        ' template's entries are then skipped.
                                        If pSectionPageNumberLocal >= g_lListPagesMaximum Then
                                            tvwLayouts.Nodes.Find(pTemplateKey, True)(0).Nodes.Add(pTemplateKey & "Page$$MAX", "...", 10, 10)
                                            tvwLayouts.Nodes.Find(pTemplateKey & "Page$$MAX", True)(0).ContextMenuStrip = Me.mnuTreeViewContextMenu

                                            If pPageNo > g_lListPagesMaximum And g_pActiveNodeKey = pTemplateKey Then
                                                pNode = tvwLayouts.Nodes.Find(pTemplateKey & "Page$$MAX", True)(0)
                                                pNode.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
                                                pNode.Text = pNode.Text
                                            End If

                                            GoTo NextTemplateKey
                                        End If

                                    End If

                                End If
                            Next

' Jump target that ends the page loop for the current template and moves on to the next one.
NextTemplateKey:

                        Next T

                    End If

                Next s
            Next b

            Dim CountofAllNodes As Integer
            ' The three group headers are always present, so a count above three means at least
            ' one layout or book node exists.
            CountofAllNodes = tvwLayouts.GetNodeCount(True)


            tvwLayouts.Update()

            If CountofAllNodes > 3 Then

                ' If the active key has no node, recovery takes over and the remaining steps of
                ' this refresh are skipped.
                If KeyExists(g_pActiveNodeKey) = False Then
                    RecoverFromUnknownActiveLayout()
                    Exit Sub
                End If

                pNode = tvwLayouts.Nodes.Find(g_pActiveNodeKey, True)(0)
                pNode.NodeFont = New System.Drawing.Font(Me.tvwLayouts.Font, System.Drawing.FontStyle.Bold)
                ' This suffix is what the paste handler strips when naming a copied template.
                pNode.Text = pNode.Text & " (Active)"

                ' If the previously current node is gone, the active node becomes current.
                If KeyExists(m_pCurrentNodeKey) = False Then
                    m_pCurrentNodeKey = g_pActiveNodeKey
                End If

                Me.ActiveNodeName = pNode.Text
                Me.ActiveNodeType = GetNodeType(g_pActiveNodeKey)

                pNode = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0)
                tvwLayouts.SelectedNode = pNode
                Me.CurrentNodeName = pNode.Text
                Me.CurrentNodeKey = m_pCurrentNodeKey
                Me.CurrentNodeType = GetNodeType(m_pCurrentNodeKey)
                m_pCurrentNode = pNode
                ' Copy sources are cleared on every refresh that reaches this point, so a copy
                ' does not survive a rebuild.
                m_pCopyFromPageLayout = ""
                m_pCopyFromSeriesTemplateLayout = ""
                m_pCopyFromSectionTemplateLayout = ""
            Else
                ' With no layouts, index 1 of the zero-based node collection, the Map Series
                ' Layouts header, is selected, and all name, key and type state is emptied,
                ' including the active key.
                pNode = tvwLayouts.Nodes.Item(1)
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

            If Not pExpandedStatusCollection Is Nothing Then
                SetNodeExpandedStatus(pExpandedStatusCollection)
            End If

            UpdateMenusForLicenseLevel()

            ' The first refresh only clears the flag, and each later refresh calls SetDirty on the
            ' document.
            If m_bDocumentsFirstRefresh = True Then
                m_bDocumentsFirstRefresh = False
            Else
                ' Set the document as dirty
                pMxDocument = m_application.Document
                pDocumentDirty = pMxDocument
                pDocumentDirty.SetDirty()
            End If

        Catch ex As Exception
            ' Any failure during the rebuild is reported in a dialog, and the tree may be left
            ' partly built.
            ShowDialog("An error has occured while attempting to refresh Layouts table of contents." & vbNewLine, vbNullString, vbNullString, ex)
        End Try
    End Sub

End Class
