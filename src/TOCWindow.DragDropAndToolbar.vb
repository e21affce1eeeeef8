' Drags layout nodes within the tvwLayouts tree and runs the window's toolbar buttons. ItemDrag
' records the dragged node's key in m_pCurrentNodeKey and starts a move drag for image indexes 2,
' 4 and 8. DragOver and DragDrop then decide from the target's image index whether the drop is
' accepted, and DragDrop stores the target's key in m_DragDropNodeKey. After the drag ends, a
' Copy, Move or Cancel menu appears; its handlers act on the two keys through the page, series and
' book layout managers and then clear both keys and m_bIsDragandDrop. The toolbar handlers run
' named framework commands or show and hide the element panel.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports System.Collections.Generic
Imports FENDEVEXPageLayouts
Imports FENDEVEXSeriesLayouts
Imports FENDEVEXBookLayouts

Partial Public Class TOCWindow
    Inherits System.Windows.Forms.UserControl
    Implements IDockableWindowDef

    ''' <summary>
    ''' Only the type name "TreeNode" is tested, so other dragged items are ignored. Image index
    ''' picks the node kind: only 2, 4 and 8 start a drag, and every other index just selects the
    ''' node. DoDragDrop does not return until the drop or cancel, so when it returns
    ''' m_bIsDragandDrop holds whatever DragOver, DragDrop or DragLeave left in it.
    ''' </summary>
    Private Sub tvwLayouts_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        If e.Item.GetType.Name = "TreeNode" Then
            ' Clearing the target key here means a later menu click cannot act on a drop target
            ' left over from an earlier drag.
            m_DragDropNodeKey = ""
            m_pCurrentNode = CType(e.Item, TreeNode)
            m_pCurrentNodeKey = e.Item.Name
            tvwLayouts.SelectedNode = CType(e.Item, TreeNode)
            Select Case m_pCurrentNode.ImageIndex
                Case 1
                    'PageLayouts
                Case 2
                    'PageLayout
                    m_bIsDragandDrop = True
                    ' The flag is set before the drag starts because DragOver accepts no target
                    ' while it is False.
                    Me.DoDragDrop(e.Item, DragDropEffects.Move)
                Case 3
                Case 4
                    'SeriesLayout
                    m_bIsDragandDrop = True
                    Me.DoDragDrop(e.Item, DragDropEffects.Move)
                Case 5
                Case 6
                    'Book
                Case 7
                    'Section
                Case 8
                    m_bIsDragandDrop = True
                    Me.DoDragDrop(e.Item, DragDropEffects.Move)
                Case 9
                    'SeriesLayoutPage
                Case 10
                    'SectionTemplatePage
            End Select
        End If
        ' Reaching this with True means DragDrop accepted the target node, so the user is asked
        ' what to do with the drop. A drag that was refused or left the tree shows no menu.
        If m_bIsDragandDrop = True Then
            'prompt user to copy or move
            mnuTreeViewContextMenu.Items.Clear()
            ' The context menu is shared, so its items are rebuilt for the drag-drop choices each
            ' time.
            mnuTreeViewContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuDragDropCopy, mnuDragDropMove, mnuDragDropSpace1, mnuDragDropCancel})
            mnuTreeViewContextMenu.Show(CType(sender, Control), tvwLayouts.PointToClient(Control.MousePosition))
        End If
        ' Reset so the next ItemDrag starts from False. The menu handlers test m_DragDropNodeKey,
        ' not this flag, to know whether a target was chosen.
        m_bIsDragandDrop = False
    End Sub

    ''' <summary>
    ''' Records the drop target for the menu handlers. Indexes 1, 2, 3, 4, 7 and 8 are accepted and
    ''' their key is stored. Indexes 5, 6, 9 and 10 clear the flag, so ItemDrag shows no menu and
    ''' the key stays empty.
    ''' </summary>
    Private Sub tvwLayouts_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If m_bIsDragandDrop = False Then
            MsgBox("Drag and Drop must remain inside Layouts table of contents!", MsgBoxStyle.Exclamation, "Can't Drop Layout")
            Exit Sub
        End If

        ' The screen position of the mouse is turned into tree coordinates to find the node under
        ' the pointer. DragOver reports None over empty space, so the drop is not raised there.
        Dim TargetNode As TreeNode = tvwLayouts.GetNodeAt(tvwLayouts.PointToClient(Control.MousePosition))
        Select Case TargetNode.ImageIndex
            Case 1
                'PageLayouts
                m_bIsDragandDrop = True
                m_DragDropNodeKey = TargetNode.Name
            Case 2
                'PageLayout
                m_bIsDragandDrop = True
                m_DragDropNodeKey = TargetNode.Name
            Case 3
                m_bIsDragandDrop = True
                m_DragDropNodeKey = TargetNode.Name
            Case 4
                'SeriesLayout
                m_bIsDragandDrop = True
                m_DragDropNodeKey = TargetNode.Name
            Case 5
                ' Clearing the flag here stops ItemDrag from showing the copy/move menu once
                ' DoDragDrop returns.
                m_bIsDragandDrop = False
            Case 6
                'Book
                m_bIsDragandDrop = False
            Case 7
                'Section
                m_bIsDragandDrop = True
                m_DragDropNodeKey = TargetNode.Name
            Case 8
                'SectionTemplate
                m_bIsDragandDrop = True
                m_DragDropNodeKey = TargetNode.Name
            Case 9
                'SeriesLayoutPage
                m_bIsDragandDrop = False
            Case 10
                'SectionTemplatePage
                m_bIsDragandDrop = False
        End Select
    End Sub

    ''' <summary>
    ''' Once the pointer leaves the tree, the flag stays False for the rest of this drag, so
    ''' DragOver refuses every node even if the pointer comes back.
    ''' </summary>
    Private Sub tvwLayouts_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        m_bIsDragandDrop = False
    End Sub

    ''' <summary>
    ''' The image indexes that get Move here must match those that DragDrop accepts: 1, 2, 3, 4, 7
    ''' and 8. A None effect shows the no-drop cursor, and a drop there is not raised.
    ''' </summary>
    Private Sub tvwLayouts_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim TargetNode As TreeNode = tvwLayouts.GetNodeAt(tvwLayouts.PointToClient(Control.MousePosition))
        If m_bIsDragandDrop = True AndAlso TargetNode IsNot Nothing Then
            Select Case TargetNode.ImageIndex
                Case 1
                    'PageLayouts
                    e.Effect = DragDropEffects.Move
                Case 2
                    'PageLayout
                    e.Effect = DragDropEffects.Move
                Case 3
                    e.Effect = DragDropEffects.Move
                Case 4
                    'SeriesLayout
                    e.Effect = DragDropEffects.Move
                Case 5
                    e.Effect = DragDropEffects.None
                Case 6
                    'Book
                    e.Effect = DragDropEffects.None
                Case 7
                    'Section
                    e.Effect = DragDropEffects.Move
                Case 8
                    'SectionTemplate
                    e.Effect = DragDropEffects.Move
                Case 9
                    'SeriesLayoutPage
                    e.Effect = DragDropEffects.None
                Case 10
                    'SectionTemplatePage
                    e.Effect = DragDropEffects.None
            End Select
        Else
            ' No drag started by ItemDrag, or no node under the pointer, so nothing can be
            ' dropped.
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Copies the dragged layout and adds the copy to the list that owns the drop target. The
    ''' source node is left in place.
    ''' </summary>
    Private Sub mnuDragDropCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This parses as (m_DragDropNodeKey = "") = False, so the body runs only when DragDrop
        ' stored a target key.
        If m_DragDropNodeKey = "" = False Then
            Dim pMouseCursor As IMouseCursor
            pMouseCursor = New MouseCursor
            pMouseCursor.SetCursor(2)
            Dim sLayoutListText As String = ""
            Dim pCopiedLayout As IPageLayout
            m_application.StatusBar.Message(0) = "Copying Layout..."

            ' Find searches every level of the tree and takes the first match. The " (Active)"
            ' suffix is stripped so the copy's list name does not carry the active marker.
            If tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Name = g_pActiveNodeKey Then
                sLayoutListText = Replace(tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Text, " (Active)", "")
            Else
                sLayoutListText = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Text
            End If

            ' The active node is copied from the document's current page layout with IObjectCopy
            ' instead of from a manager. Other nodes are copied by the manager that matches the
            ' source type.
            If tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Name = g_pActiveNodeKey Then
                'clone active layout here
                Dim pMxDocument As IMxDocument = DirectCast(m_application.Document, IMxDocument)
                Dim pFromPageLayout As IPageLayout = pMxDocument.PageLayout
                Dim pObjectCopy As IObjectCopy = New ObjectCopy
                pCopiedLayout = pObjectCopy.Copy(pFromPageLayout)
            ElseIf GetNodeType(m_pCurrentNodeKey) = "PageLayout" Then
                pCopiedLayout = m_FENDEVEXPageLayoutManager.Copy(m_pCurrentNodeKey)
            ElseIf GetNodeType(m_pCurrentNodeKey) = "SeriesLayout" Then
                pCopiedLayout = m_FENDEVEXSeriesLayoutManager.Copy(m_pCurrentNodeKey)
            ElseIf GetNodeType(m_pCurrentNodeKey) = "SectionTemplate" Then
                pCopiedLayout = m_FENDEVEXBookLayoutManager.CopyTemplate(m_pCurrentNodeKey)
            Else
                ' Any other source type adds nothing: the status text and drag state are reset
                ' here, because the exit skips the reset at the end of the method.
                pCopiedLayout = Nothing
                m_application.StatusBar.Message(0) = ""
                m_DragDropNodeKey = ""
                m_bIsDragandDrop = False
                Exit Sub
            End If

            ' The destination is chosen by the target's type, not the source's. For example, a
            ' page layout dropped on a series layout node is added to the series layout manager.
            If GetNodeType(m_DragDropNodeKey) = "PageLayouts" Or GetNodeType(m_DragDropNodeKey) = "PageLayout" Then
                m_FENDEVEXPageLayoutManager.Add(pCopiedLayout, sLayoutListText)
            ElseIf GetNodeType(m_DragDropNodeKey) = "SeriesLayouts" Or GetNodeType(m_DragDropNodeKey) = "SeriesLayout" Then
                m_FENDEVEXSeriesLayoutManager.Add(pCopiedLayout, sLayoutListText)
            ElseIf GetNodeType(m_DragDropNodeKey) = "Section" Or GetNodeType(m_DragDropNodeKey) = "SectionTemplate" Then
                'get NodeKey of Parent Section
                Dim SectionKey As String
                If GetNodeType(m_DragDropNodeKey) = "Section" Then
                    SectionKey = m_DragDropNodeKey
                Else 'template
                    SectionKey = m_FENDEVEXBookLayoutManager.ParentSectionKey(m_DragDropNodeKey)
                End If
                m_FENDEVEXBookLayoutManager.AddTemplate(SectionKey, pCopiedLayout, sLayoutListText)
            End If

            RefreshTreeView()
            m_application.StatusBar.Message(0) = ""
        End If
        ' The keys are reset on every path through the handler, including when no target was
        ' chosen.
        m_DragDropNodeKey = ""
        m_bIsDragandDrop = False
    End Sub

    ''' <summary>
    ''' Move either reorders the layout within its own list or transfers it: the layout is copied
    ''' into the target list and then removed from its source.
    ''' </summary>
    Private Sub mnuDragDropMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_DragDropNodeKey = "" = False Then  'drop node has been selcted 
            Dim bReOrder As Boolean = False

            ' It is a reorder only when source and target are in the same list: page layout to
            ' page list, series layout to series list, or a template to the same parent section.
            If GetNodeType(m_pCurrentNodeKey) = "PageLayout" And (GetNodeType(m_DragDropNodeKey) = "PageLayouts" Or GetNodeType(m_DragDropNodeKey) = "PageLayout") Then
                'ReOrder 
                bReOrder = True
            ElseIf GetNodeType(m_pCurrentNodeKey) = "SeriesLayout" And (GetNodeType(m_DragDropNodeKey) = "SeriesLayouts" Or GetNodeType(m_DragDropNodeKey) = "SeriesLayout") Then
                'ReOrder
                bReOrder = True
            ElseIf GetNodeType(m_pCurrentNodeKey) = "SectionTemplate" And (GetNodeType(m_DragDropNodeKey) = "Section" Or GetNodeType(m_DragDropNodeKey) = "SectionTemplate") Then
                Dim sDragDropParentSectionKey As String
                If GetNodeType(m_DragDropNodeKey) = "Section" Then
                    sDragDropParentSectionKey = m_DragDropNodeKey
                Else
                    sDragDropParentSectionKey = m_FENDEVEXBookLayoutManager.ParentSectionKey(m_DragDropNodeKey)
                End If
                Dim sCurrentNodeParentSectionKey As String = m_FENDEVEXBookLayoutManager.ParentSectionKey(m_pCurrentNodeKey)
                ' Templates in different sections leave bReOrder False and fall through to the
                ' transfer branch.
                If sCurrentNodeParentSectionKey = sDragDropParentSectionKey Then
                    'ReOrder
                    bReOrder = True
                End If
            End If

            If bReOrder = True Then
                ' In a reorder, dropping on a root or section node has no list position to take,
                ' so nothing moves. The keys are still reset at CompleteMoveAndExit.
                If GetNodeType(m_DragDropNodeKey) = "PageLayouts" Or GetNodeType(m_DragDropNodeKey) = "SeriesLayouts" Or _
                    GetNodeType(m_DragDropNodeKey) = "Section" Then
                    'dropping on root layouts nodes is invalid
                Else
                    ' A drop onto the dragged node itself leaves the order unchanged.
                    If m_DragDropNodeKey = m_pCurrentNodeKey Then
                        'do nothing - dragging onto self - reset values and be done
                        GoTo CompleteMoveAndExit
                    End If

                    'reorder
                    'check if need to move up or down in list and reorder
                    Dim iCurrentNodeIndex As Integer
                    Dim iDropNodeIndex As Integer
                    Dim i As Integer
                    ' Index is the node's position among its siblings, and it is used as the
                    ' layout's position in its manager's list.
                    iCurrentNodeIndex = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Index
                    iDropNodeIndex = tvwLayouts.Nodes.Find(m_DragDropNodeKey, True)(0).Index
                    ' Each FENDEVEX_Move_Down or FENDEVEX_Move_Up call moves the item one place, so the loop runs
                    ' once per place crossed. Example: from index 1 to index 4 makes three
                    ' FENDEVEX_Move_Down calls and leaves the item at index 4.
                    If iCurrentNodeIndex < iDropNodeIndex Then 'Move Down
                        For i = iCurrentNodeIndex To iDropNodeIndex - 1
                            If GetNodeType(m_pCurrentNodeKey) = "PageLayout" Then
                                ' Each call moves the layout one place. The page manager is called
                                ' through MoveLayout, while the series and book managers are
                                ' called through MoveTemplate, each with its own FENDEVEX_Move
                                ' enum.
                                m_FENDEVEXPageLayoutManager.MoveLayout(m_pCurrentNodeKey, FENDEVEXPageLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
                            ElseIf GetNodeType(m_pCurrentNodeKey) = "SeriesLayout" Then
                                m_FENDEVEXSeriesLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXSeriesLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
                            ElseIf GetNodeType(m_pCurrentNodeKey) = "SectionTemplate" Then
                                m_FENDEVEXBookLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Down)
                            End If
                        Next
                    Else ' Move Up
                        ' Example: from index 4 up to index 1 makes three FENDEVEX_Move_Up calls.
                        For i = iDropNodeIndex To iCurrentNodeIndex - 1
                            If GetNodeType(m_pCurrentNodeKey) = "PageLayout" Then
                                m_FENDEVEXPageLayoutManager.MoveLayout(m_pCurrentNodeKey, FENDEVEXPageLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
                            ElseIf GetNodeType(m_pCurrentNodeKey) = "SeriesLayout" Then
                                m_FENDEVEXSeriesLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXSeriesLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
                            ElseIf GetNodeType(m_pCurrentNodeKey) = "SectionTemplate" Then
                                m_FENDEVEXBookLayoutManager.MoveTemplate(m_pCurrentNodeKey, FENDEVEXBookLayoutManager.FENDEVEX_Move.FENDEVEX_Move_Up)
                            End If
                        Next
                    End If
                    ' The tree is rebuilt only once, after all the single-step moves are done.
                    RefreshTreeView()
                End If
            Else
                'Move into this list here -- Drag n' drop code
                Dim pMouseCursor As IMouseCursor
                ' The transfer copies the source the same way the Copy handler does. The source is
                ' removed only after the copy has been added.
                pMouseCursor = New MouseCursor
                pMouseCursor.SetCursor(2)
                Dim sLayoutListText As String = ""
                Dim pCopiedLayout As IPageLayout
                m_application.StatusBar.Message(0) = "Moving Layout..."

                If tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Name = g_pActiveNodeKey Then
                    sLayoutListText = Replace(tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Text, " (Active)", "")
                Else
                    sLayoutListText = tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Text
                End If

                If tvwLayouts.Nodes.Find(m_pCurrentNodeKey, True)(0).Name = g_pActiveNodeKey Then
                    'clone active layout here
                    Dim pMxDocument As IMxDocument = DirectCast(m_application.Document, IMxDocument)
                    Dim pFromPageLayout As IPageLayout = pMxDocument.PageLayout
                    Dim pObjectCopy As IObjectCopy = New ObjectCopy
                    pCopiedLayout = pObjectCopy.Copy(pFromPageLayout)
                ElseIf GetNodeType(m_pCurrentNodeKey) = "PageLayout" Then
                    pCopiedLayout = m_FENDEVEXPageLayoutManager.Copy(m_pCurrentNodeKey)
                ElseIf GetNodeType(m_pCurrentNodeKey) = "SeriesLayout" Then
                    pCopiedLayout = m_FENDEVEXSeriesLayoutManager.Copy(m_pCurrentNodeKey)
                ElseIf GetNodeType(m_pCurrentNodeKey) = "SectionTemplate" Then
                    pCopiedLayout = m_FENDEVEXBookLayoutManager.CopyTemplate(m_pCurrentNodeKey)
                Else
                    ' Any other source type moves nothing: the state is reset here because the
                    ' exit skips CompleteMoveAndExit.
                    pCopiedLayout = Nothing
                    m_application.StatusBar.Message(0) = ""
                    m_DragDropNodeKey = ""
                    m_bIsDragandDrop = False
                    Exit Sub
                End If

                If GetNodeType(m_DragDropNodeKey) = "PageLayouts" Or GetNodeType(m_DragDropNodeKey) = "PageLayout" Then
                    m_FENDEVEXPageLayoutManager.Add(pCopiedLayout, sLayoutListText)
                ElseIf GetNodeType(m_DragDropNodeKey) = "SeriesLayouts" Or GetNodeType(m_DragDropNodeKey) = "SeriesLayout" Then
                    m_FENDEVEXSeriesLayoutManager.Add(pCopiedLayout, sLayoutListText)
                ElseIf GetNodeType(m_DragDropNodeKey) = "Section" Or GetNodeType(m_DragDropNodeKey) = "SectionTemplate" Then
                    'get NodeKey of Parent Section
                    Dim SectionKey As String
                    If GetNodeType(m_DragDropNodeKey) = "Section" Then
                        SectionKey = m_DragDropNodeKey
                    Else 'template
                        SectionKey = m_FENDEVEXBookLayoutManager.ParentSectionKey(m_DragDropNodeKey)
                    End If
                    m_FENDEVEXBookLayoutManager.AddTemplate(SectionKey, pCopiedLayout, sLayoutListText)
                End If
                'After successful transfer - remove the orig node
                If GetNodeType(m_pCurrentNodeKey) = "PageLayout" Then
                    ' The source is removed by its own type's manager, which may differ from the
                    ' manager that just received the copy.
                    m_FENDEVEXPageLayoutManager.Remove(m_pCurrentNodeKey)
                ElseIf GetNodeType(m_pCurrentNodeKey) = "SeriesLayout" Then
                    m_FENDEVEXSeriesLayoutManager.Remove(m_pCurrentNodeKey)
                ElseIf GetNodeType(m_pCurrentNodeKey) = "SectionTemplate" Then
                    m_FENDEVEXBookLayoutManager.RemoveTemplate(m_pCurrentNodeKey)
                End If
                'new keys should be auto-generated from the TLM-Add routines, grab these new keys from the structures and update the form-level nodekey vars for renaming processes
                Dim sNewNodeKey As String

                ' The new key is read at position Count, which is the last entry when the keys are
                ' numbered from 1. The code relies on the added layout being that last entry.
                If GetNodeType(m_DragDropNodeKey) = "PageLayouts" Or GetNodeType(m_DragDropNodeKey) = "PageLayout" Then
                    sNewNodeKey = m_FENDEVEXPageLayoutManager.Keys(m_FENDEVEXPageLayoutManager.Count)
                    ' If the moved layout was the active one, the active-node globals follow it to
                    ' its new key, so it keeps its active marker after the refresh.
                    If m_pCurrentNodeKey = g_pActiveNodeKey Then
                        g_pActiveNodeKey = sNewNodeKey
                        ActiveNodeName = sNewNodeKey
                        ActiveNodeType = "PageLayout"
                    End If
                    ' m_pCurrentNodeKey now names the moved layout, because the old key was
                    ' removed with the source.
                    m_pCurrentNodeKey = sNewNodeKey
                ElseIf GetNodeType(m_DragDropNodeKey) = "SeriesLayouts" Or GetNodeType(m_DragDropNodeKey) = "SeriesLayout" Then
                    sNewNodeKey = m_FENDEVEXSeriesLayoutManager.Keys(m_FENDEVEXSeriesLayoutManager.Count)
                    If m_pCurrentNodeKey = g_pActiveNodeKey Then
                        g_pActiveNodeKey = sNewNodeKey
                        ActiveNodeName = sNewNodeKey
                        ActiveNodeType = "SeriesLayout"
                    End If
                    m_pCurrentNodeKey = sNewNodeKey
                ElseIf GetNodeType(m_DragDropNodeKey) = "Section" Or GetNodeType(m_DragDropNodeKey) = "SectionTemplate" Then
                    Dim SectionKey As String
                    If GetNodeType(m_DragDropNodeKey) = "Section" Then
                        SectionKey = m_DragDropNodeKey
                    Else 'template
                        SectionKey = m_FENDEVEXBookLayoutManager.ParentSectionKey(m_DragDropNodeKey)
                    End If
                    ' For a book section, the new template's key is the last of that section's
                    ' template keys.
                    sNewNodeKey = m_FENDEVEXBookLayoutManager.TemplateKeys(SectionKey)(m_FENDEVEXBookLayoutManager.TemplateCount(SectionKey))
                    If m_pCurrentNodeKey = g_pActiveNodeKey Then
                        g_pActiveNodeKey = sNewNodeKey
                        ActiveNodeName = sNewNodeKey
                        ActiveNodeType = "SectionTemplate"
                    End If
                    m_pCurrentNodeKey = sNewNodeKey
                End If
                RefreshTreeView()
                m_application.StatusBar.Message(0) = ""
            End If
        End If
' Reached both by the GoTo for a self-drop and by normal completion, so the drag state is always
' cleared.
CompleteMoveAndExit:

        'Reset to original values
        m_DragDropNodeKey = ""
        m_bIsDragandDrop = False
    End Sub

    ''' <summary>
    ''' Cancel changes no layouts. It only clears the stored target and the flag, so a later menu
    ''' click does nothing.
    ''' </summary>
    Private Sub mnuDragDropCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_DragDropNodeKey = ""
        m_bIsDragandDrop = False
    End Sub

    ''' <summary>
    ''' Looks up a command by its UID string in the document's command bars and runs it. If no
    ''' command item is found, the click does nothing.
    ''' </summary>
    Private Sub tsbtnRefreshLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pCmdId As IUID
        Dim pCmdItem As ICommandItem
        Dim pCmdBars As ICommandBars

        pCmdId = New UID
        pCmdId.Value = "FENDEVEXLayoutsCmds.RefreshLayout"
        pCmdBars = m_application.Document.CommandBars
        pCmdItem = pCmdBars.Find(pCmdId, False, False)
        If pCmdItem Is Nothing = False Then
            pCmdItem.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup-and-execute pattern as the refresh button, for the preview command.
    ''' </summary>
    Private Sub tsbtnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim pCmdId As IUID
        Dim pCmdItem As ICommandItem
        Dim pCmdBars As ICommandBars
        pCmdId = New UID
        pCmdId.Value = "FENDEVEXLayoutsCmds.PreviewPages"
        pCmdBars = m_application.Document.CommandBars
        pCmdItem = pCmdBars.Find(pCmdId, False, False)
        If pCmdItem Is Nothing = False Then
            pCmdItem.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Hiding the panel clears the grid rows and drops m_pSelriNexElements. Showing it calls
    ''' RefreshSelriNexElementList, so the list is rebuilt each time the panel opens.
    ''' </summary>
    Private Sub tsbtnSelriNexElements_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.PanelSelriNexElements.Visible = True Then
            Me.DataGridElementList.Rows.Clear()
            Me.m_pSelriNexElements = Nothing
            Me.PanelSelriNexElements.Visible = False
        Else
            Me.PanelSelriNexElements.Visible = True
            RefreshSelriNexElementList()
        End If
    End Sub

End Class
