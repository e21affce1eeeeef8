' Handles mouse clicks and the context menu for the layout tree in the dockable TOC window, and
' keeps its display state when the tree is refreshed. Clicks and double-clicks store the clicked
' node in shared fields. Depending on g_bActivateOnSingleClick, they then use the node's
' ImageIndex to choose which context-menu click handler to call. The context menu's Opening
' handler reads those same fields and rebuilds the menu from reusable item instances for that node
' kind. RecordNodeExpandedStatus takes a snapshot keyed by node Name, and SetNodeExpandedStatus
' reapplies it, so a snapshot taken before the tree is repopulated can be restored afterwards.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework

Partial Public Class TOCWindow
  Inherits System.Windows.Forms.UserControl
  Implements ESRI.ArcGIS.Framework.IDockableWindowDef

  ''' <summary>
  ''' Acts only when single-click activation is off, so each activation happens through one gesture
  ''' or the other, never both. Any mouse button counts here. Unlike the single-click handler, this
  ''' one does not update CurrentNodeName, CurrentNodeKey or CurrentNodeType. Image indexes 1, 3, 5,
  ''' 6 and 7 only record the node.
  ''' </summary>
  Private Sub tvwLayouts_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
    m_pCurrentNode = e.Node
    m_pCurrentNodeKey = e.Node.Name
    If Not g_bActivateOnSingleClick Then
      Select Case m_pCurrentNode.ImageIndex
        Case 1
        Case 2
          mnuPageLayoutActivate_Click(mnuPageLayoutActivate, New System.EventArgs)
        Case 3
        Case 4
          mnuSeriesTemplateActivate_Click(mnuSeriesTemplateActivate, New System.EventArgs)
        Case 5
        Case 6
        Case 7
        Case 8
          mnuActivateTemplate_Click(mnuActivateTemplate, New System.EventArgs)
        Case 9
          mnuSeriesLayoutPageSetDefault_Click(mnuSeriesLayoutPageSetDefault, New System.EventArgs)
        Case 10
          mnuTemplatePageSetDefault_Click(mnuTemplatePageSetDefault, New System.EventArgs)
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Every click with any button records the node and its type before the flag is checked. A
  ''' right-click therefore sets m_pCurrentNode and m_pCurrentNodeKey, which
  ''' TreeViewContextMenu_Opening then reads to build its menu.
  ''' </summary>
  Private Sub tvwLayouts_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
    m_pCurrentNode = e.Node
    m_pCurrentNodeKey = e.Node.Name
    CurrentNodeName = e.Node.Text
    CurrentNodeKey = e.Node.Name
    Me.CurrentNodeType = Me.GetNodeType(CurrentNodeKey)
    ' With single-click activation on, only the left button activates, so a right-click selects
    ' the node for the menu without activating it.
    If g_bActivateOnSingleClick And e.Button = MouseButtons.Left Then
      Select Case m_pCurrentNode.ImageIndex
        Case 1
        Case 2
          mnuPageLayoutActivate_Click(mnuPageLayoutActivate, New System.EventArgs)
        Case 3
        Case 4
          mnuSeriesTemplateActivate_Click(mnuSeriesTemplateActivate, New System.EventArgs)
        Case 5
        Case 6
        Case 7
        Case 8
          mnuActivateTemplate_Click(mnuActivateTemplate, New System.EventArgs)
        Case 9
          mnuSeriesLayoutPageSetDefault_Click(mnuSeriesLayoutPageSetDefault, New System.EventArgs)
        Case 10
          mnuTemplatePageSetDefault_Click(mnuTemplatePageSetDefault, New System.EventArgs)
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Builds the menu for whichever node was clicked last. It uses the node's ImageIndex as its kind
  ''' and sets each item's Enabled state from the copy buffers and the node's position among its
  ''' siblings.
  ''' </summary>
  Public Sub TreeViewContextMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Dim pControl As Control
    Dim pFirstSibling As TreeNode
    Dim pLastSibling As TreeNode

    ' During a drag and drop, the handler changes neither the items nor e.Cancel, so the menu
    ' keeps whatever it held from the previous opening.
    If m_bIsDragandDrop Then
    ElseIf m_pCurrentNodeKey = "" OrElse tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True).Length = 0 Then
      ' No node has been clicked yet, or the last clicked node is gone: no menu opens.
      e.Cancel = True
    Else
      ' The search covers all levels and takes the first node whose Name matches. The name and
      ' type are read from the tree at this moment rather than taken from the click.
      CurrentNodeName = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Text
      CurrentNodeKey = m_pCurrentNodeKey
      CurrentNodeType = GetNodeType(m_pCurrentNodeKey)
      ' Sibling checks below compare Text, not node identity. Any sibling whose text equals the
      ' first or last sibling's text is treated as being at that end.
      pLastSibling = LastSibling(m_pCurrentNode)
      pFirstSibling = FirstSibling(m_pCurrentNode)
      pControl = mnuTreeViewContextMenu.SourceControl
      ' The same ToolStripItem objects are reused on every opening. Clearing first makes sure only
      ' the set for the current node kind shows.
      mnuTreeViewContextMenu.Items.Clear()
      Select Case m_pCurrentNode.ImageIndex
        Case 1
          ' An empty copy buffer means nothing has been copied, so Paste is disabled.
          If m_pCopyFromPageLayout = "" Then
            mnuPageLayoutsPaste.Enabled = False
          Else
            mnuPageLayoutsPaste.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuNewPageLayout, mnuPageLayoutsSpace1, mnuPageLayoutsPaste, mnuPageLayoutsSpace2, mnuHideShowPages, mnuPageLayoutsSpace3, mnuShowToolbar})
        Case 2
          If m_pCopyFromPageLayout = "" Then
            mnuPastePageLayout.Enabled = False
          Else
            mnuPastePageLayout.Enabled = True
          End If
          ' For example, when a page layout is its parent's only child, it is both first and last
          ' sibling. All four move items are then disabled.
          If pLastSibling.Text = m_pCurrentNode.Text Then
            mnuMovePageLayoutDown.Enabled = False
            mnuMovePageLayoutBottom.Enabled = False
          Else
            mnuMovePageLayoutDown.Enabled = True
            mnuMovePageLayoutBottom.Enabled = True
          End If
          If pFirstSibling.Text = m_pCurrentNode.Text Then
            mnuMovePageLayoutUp.Enabled = False
            mnuMovePageLayoutTop.Enabled = False
          Else
            mnuMovePageLayoutUp.Enabled = True
            mnuMovePageLayoutTop.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuPageLayoutActivate, mnuRenamePageLayout, mnuMovePageLayout, mnuPageLayoutSpace, mnuCopyPageLayout, mnuPastePageLayout, mnuRemovePageLayout})
        Case 3
          If m_pCopyFromSeriesTemplateLayout = "" Then
            mnuSeriesLayoutsPaste.Enabled = False
          Else
            mnuSeriesLayoutsPaste.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuNewSeriesTemplate, mnuSeriesLayoutsSpace1, mnuSeriesLayoutsPaste})
        Case 4
          If m_pCopyFromSeriesTemplateLayout = "" Then
            mnuSeriesTemplatePaste.Enabled = False
          Else
            mnuSeriesTemplatePaste.Enabled = True
          End If
          If pLastSibling.Text = m_pCurrentNode.Text Then
            mnuSeriesTemplateMoveDown.Enabled = False
            mnuSeriesTemplateMoveBottom.Enabled = False
          Else
            mnuSeriesTemplateMoveDown.Enabled = True
            mnuSeriesTemplateMoveBottom.Enabled = True
          End If
          If pFirstSibling.Text = m_pCurrentNode.Text Then
            mnuSeriesTemplateMoveUp.Enabled = False
            mnuSeriesTemplateMoveTop.Enabled = False
          Else
            mnuSeriesTemplateMoveUp.Enabled = True
            mnuSeriesTemplateMoveTop.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuSeriesTemplateActivate, mnuSeriesTemplateRename, mnuSeriesTemplateMove, mnuSeriesTemplateSpace, mnuSeriesTemplateCopy, mnuSeriesTemplatePaste, mnuSeriesTemplateRemove})
        Case 5
          ' This kind has no paste or move items, so no Enabled state is set.
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuNewBookLayout, mnuBookLayoutsSpace, mnuBookLayoutsAdvancedProOnly})
        Case 6
          ' Book layouts adjust only their move items. Their paste item keeps the Enabled state it
          ' already has.
          If pLastSibling.Text = m_pCurrentNode.Text Then
            mnuBookLayoutMoveDown.Enabled = False
            mnuBookLayoutMoveBottom.Enabled = False
          Else
            mnuBookLayoutMoveDown.Enabled = True
            mnuBookLayoutMoveBottom.Enabled = True
          End If
          If pFirstSibling.Text = m_pCurrentNode.Text Then
            mnuBookLayoutMoveUp.Enabled = False
            mnuBookLayoutMoveTop.Enabled = False
          Else
            mnuBookLayoutMoveUp.Enabled = True
            mnuBookLayoutMoveTop.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuNewSection, mnuBookLayoutSpace1, mnuRenameBookLayout, mnuBookLayoutMove, mnuBookLayoutSpace2, mnuBookLayoutCopy, mnuBookLayoutPaste, mnuRemoveBookLayout, mnuBookLayoutSpace3, mnuBookLayoutProperties})
        Case 7
          ' Sections and the templates under them both read m_pCopyFromSectionTemplateLayout for
          ' their paste state.
          If m_pCopyFromSectionTemplateLayout = "" Then
            mnuSectionPaste.Enabled = False
          Else
            mnuSectionPaste.Enabled = True
          End If
          If pLastSibling.Text = m_pCurrentNode.Text Then
            mnuSectionMoveDown.Enabled = False
            mnuSectionMoveBottom.Enabled = False
          Else
            mnuSectionMoveDown.Enabled = True
            mnuSectionMoveBottom.Enabled = True
          End If
          If pFirstSibling.Text = m_pCurrentNode.Text Then
            mnuSectionMoveUp.Enabled = False
            mnuSectionMoveTop.Enabled = False
          Else
            mnuSectionMoveUp.Enabled = True
            mnuSectionMoveTop.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuSectionNewTemplate, mnuSectionSpace1, mnuRenameSection, mnuSectionMove, mnuSectionSpace2, mnuSectionCopy, mnuSectionPaste, mnuRemoveSection, mnuSectionSpace3, mnuSectionProperties, mnuSectionSpace4, mnuBookLayoutProOnly})
        Case 8
          If m_pCopyFromSectionTemplateLayout = "" Then
            mnuTemplatePaste.Enabled = False
          Else
            mnuTemplatePaste.Enabled = True
          End If
          If pLastSibling.Text = m_pCurrentNode.Text Then
            mnuTemplateMoveDown.Enabled = False
            mnuTemplateMoveBottom.Enabled = False
          Else
            mnuTemplateMoveDown.Enabled = True
            mnuTemplateMoveBottom.Enabled = True
          End If
          If pFirstSibling.Text = m_pCurrentNode.Text Then
            mnuTemplateMoveUp.Enabled = False
            mnuTemplateMoveTop.Enabled = False
          Else
            mnuTemplateMoveUp.Enabled = True
            mnuTemplateMoveTop.Enabled = True
          End If
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuActivateTemplate, mnuRenameTemplate, mnuTemplateMove, mnuTemplateSpace, mnuTemplateCopy, mnuTemplatePaste, mnuRemoveTemplate, mnuTemplateSpace2, mnuTemplateProOnly})
        ' Kinds 9 and 10 offer a single item, the same action that a click or double-click runs
        ' for them.
        Case 9
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuSeriesLayoutPageSetDefault})
        Case 10
          mnuTreeViewContextMenu.Items.AddRange(New ToolStripItem() {mnuTemplatePageSetDefault})
      End Select
      ' Explicitly allows the menu to open once the items for this kind are in place.
      e.Cancel = False
    End If
  End Sub

  ''' <summary>
  ''' Walks exactly six levels of the tree. Nodes nested deeper keep their current font. A single
  ''' regular-style Font built from the tree's font is shared by every node it visits.
  ''' </summary>
  Private Sub UnboldAllNodes()
    Dim pNode1 As TreeNode
    Dim pNode2 As TreeNode
    Dim pNode3 As TreeNode
    Dim pNode4 As TreeNode
    Dim pNode5 As TreeNode
    Dim pNode6 As TreeNode
    Dim pRegularFont As New Font(tvwLayouts.Font, FontStyle.Regular)

    For Each pNode1 In tvwLayouts.Nodes
      pNode1.NodeFont = pRegularFont
      For Each pNode2 In pNode1.Nodes
        pNode2.NodeFont = pRegularFont
        For Each pNode3 In pNode2.Nodes
          pNode3.NodeFont = pRegularFont
          For Each pNode4 In pNode3.Nodes
            pNode4.NodeFont = pRegularFont
            For Each pNode5 In pNode4.Nodes
              pNode5.NodeFont = pRegularFont
              For Each pNode6 In pNode5.Nodes
                pNode6.NodeFont = pRegularFont
              Next
            Next
          Next
        Next
      Next
    Next
  End Sub

  ''' <summary>
  ''' Keys the VB Collection by node Name. Collection.Add throws on a duplicate key, so node Names
  ''' must be unique within the first six levels. The function stops at the same six-level depth as
  ''' the other walkers.
  ''' </summary>
  Private Function RecordNodeExpandedStatus() As Collection
    Dim ExpandedStatus As Collection
    Dim pNode1 As TreeNode
    Dim pNode2 As TreeNode
    Dim pNode3 As TreeNode
    Dim pNode4 As TreeNode
    Dim pNode5 As TreeNode
    Dim pNode6 As TreeNode

    ExpandedStatus = New Collection
    For Each pNode1 In tvwLayouts.Nodes
      ' GetNodeCount(True) counts all descendants. A node with none is recorded as True whatever
      ' its IsExpanded value, so a childless node that is collapsed now gets Expand called when
      ' the snapshot is restored, which shows no change.
      If pNode1.GetNodeCount(True) = 0 Then
        ExpandedStatus.Add(True, pNode1.Name)
      Else
        ExpandedStatus.Add(pNode1.IsExpanded, pNode1.Name)
      End If
      For Each pNode2 In pNode1.Nodes
        If pNode2.GetNodeCount(True) = 0 Then
          ExpandedStatus.Add(True, pNode2.Name)
        Else
          ExpandedStatus.Add(pNode2.IsExpanded, pNode2.Name)
        End If
        For Each pNode3 In pNode2.Nodes
          If pNode3.GetNodeCount(True) = 0 Then
            ExpandedStatus.Add(True, pNode3.Name)
          Else
            ExpandedStatus.Add(pNode3.IsExpanded, pNode3.Name)
          End If
          For Each pNode4 In pNode3.Nodes
            If pNode4.GetNodeCount(True) = 0 Then
              ExpandedStatus.Add(True, pNode4.Name)
            Else
              ExpandedStatus.Add(pNode4.IsExpanded, pNode4.Name)
            End If
            For Each pNode5 In pNode4.Nodes
              If pNode5.GetNodeCount(True) = 0 Then
                ExpandedStatus.Add(True, pNode5.Name)
              Else
                ExpandedStatus.Add(pNode5.IsExpanded, pNode5.Name)
              End If
              For Each pNode6 In pNode5.Nodes
                If pNode6.GetNodeCount(True) = 0 Then
                  ExpandedStatus.Add(True, pNode6.Name)
                Else
                  ExpandedStatus.Add(pNode6.IsExpanded, pNode6.Name)
                End If
              Next
            Next
          Next
        Next
      Next
    Next
    Return ExpandedStatus
  End Function

  ''' <summary>
  ''' Reapplies a snapshot from RecordNodeExpandedStatus, node by node, looking each one up by Name.
  ''' A missing key makes the Collection lookup throw, and the Catch expands the node. Nodes added
  ''' since the snapshot, or whose stored value CBool cannot convert, therefore end up expanded.
  ''' </summary>
  Private Sub SetNodeExpandedStatus(ByVal ExpandedStatus As Collection)
    Dim bExpanded As Boolean
    Dim sKey As String
    Dim pNode1 As TreeNode
    Dim pNode2 As TreeNode
    Dim pNode3 As TreeNode
    Dim pNode4 As TreeNode
    Dim pNode5 As TreeNode
    Dim pNode6 As TreeNode

    For Each pNode1 In tvwLayouts.Nodes
      sKey = pNode1.Name
      bExpanded = True
      Try
        ' The parent is expanded or collapsed before its children are visited. A child's own state
        ' is still set even when its parent stays collapsed.
        bExpanded = CBool(ExpandedStatus(sKey))
        If bExpanded Then
          pNode1.Expand()
        Else
          pNode1.Collapse()
        End If
      Catch ex As Exception
        pNode1.Expand()
      End Try
      ' Each deeper level repeats the same lookup, expand or collapse, and expand-on-failure steps
      ' as the top level, down to the sixth level.
      For Each pNode2 In pNode1.Nodes
        sKey = pNode2.Name
        bExpanded = True
        Try
          bExpanded = CBool(ExpandedStatus(sKey))
          If bExpanded Then
            pNode2.Expand()
          Else
            pNode2.Collapse()
          End If
        Catch ex As Exception
          pNode2.Expand()
        End Try
        For Each pNode3 In pNode2.Nodes
          sKey = pNode3.Name
          bExpanded = True
          Try
            bExpanded = CBool(ExpandedStatus(sKey))
            If bExpanded Then
              pNode3.Expand()
            Else
              pNode3.Collapse()
            End If
          Catch ex As Exception
            pNode3.Expand()
          End Try
          For Each pNode4 In pNode3.Nodes
            sKey = pNode4.Name
            bExpanded = True
            Try
              bExpanded = CBool(ExpandedStatus(sKey))
              If bExpanded Then
                pNode4.Expand()
              Else
                pNode4.Collapse()
              End If
            Catch ex As Exception
              pNode4.Expand()
            End Try
            For Each pNode5 In pNode4.Nodes
              sKey = pNode5.Name
              bExpanded = True
              Try
                bExpanded = CBool(ExpandedStatus(sKey))
                If bExpanded Then
                  pNode5.Expand()
                Else
                  pNode5.Collapse()
                End If
              Catch ex As Exception
                pNode5.Expand()
              End Try
              For Each pNode6 In pNode5.Nodes
                sKey = pNode6.Name
                bExpanded = True
                Try
                  bExpanded = CBool(ExpandedStatus(sKey))
                  If bExpanded Then
                    pNode6.Expand()
                  Else
                    pNode6.Collapse()
                  End If
                Catch ex As Exception
                  pNode6.Expand()
                End Try
              Next
            Next
          Next
        Next
      Next
    Next
  End Sub

  ''' <summary>
  ''' Builds a new TOCOptions on each click, shows it modally, and disposes it once ShowDialog
  ''' returns, so no dialog outlives the click.
  ''' </summary>
  Private Sub tsbtnOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim frmOptions As TOCOptions = Nothing
    If frmOptions Is Nothing OrElse frmOptions.IsDisposed Then
      frmOptions = New TOCOptions
    End If
    frmOptions.ShowDialog()
    frmOptions.Dispose()
  End Sub

  Private Sub tsbtnRefreshTOC_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    ' Rebuilds the tree on request through RefreshTOC.
    RefreshTOC()
  End Sub

End Class
