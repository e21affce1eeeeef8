Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the host stand-in as a user would, and answers the modal dialogs (message boxes, input boxes,
''' the options dialog, the property sheet) that the add-in opens while a test acts.
''' </summary>
Public Module TestHost

    ''' <summary>A started host with its new document; the start-up licence message is answered.</summary>
    Public Function StartHost() As ArcMapApplication
        Dim pApp As New ArcMapApplication
        Answer(DialogResult.OK, Sub() pApp.Startup())
        Return pApp
    End Function

    ''' <summary>The host's Layouts window.</summary>
    Public Function Window(ByVal pApp As ArcMapApplication) As TOCWindow
        Return DirectCast(pApp.DockableWindows.Single().Definition.UserData, TOCWindow)
    End Function

    ''' <summary>
    ''' Runs the action; each modal dialog that opens meanwhile is handed to onDialog, which closes it.
    ''' Returns the titles of the dialogs in the order they opened.
    ''' </summary>
    Public Function WhenDialogs(ByVal onDialog As Action(Of Form), ByVal pAction As Action) As List(Of String)
        Dim pTitles As New List(Of String)
        Dim pSeen As New HashSet(Of Form)
        Dim pTimer As New Timer With {.Interval = 30}
        AddHandler pTimer.Tick, Sub()
                                    For Each pForm As Form In New ArrayList(Application.OpenForms)
                                        If pForm.Modal AndAlso pSeen.Add(pForm) Then
                                            pTitles.Add(pForm.Text)
                                            onDialog(pForm)
                                        End If
                                    Next
                                End Sub
        pTimer.Start()
        Try
            pAction()
        Finally
            pTimer.Stop()
            pTimer.Dispose()
        End Try
        Return pTitles
    End Function

    ''' <summary>Answers every dialog with the result; an input box gets the text first and is accepted on OK.</summary>
    Public Function Answer(ByVal eResult As DialogResult, ByVal pAction As Action, Optional ByVal sText As String = Nothing) As List(Of String)
        Return WhenDialogs(Sub(pForm)
                               If sText IsNot Nothing Then
                                   For Each pBox As TextBox In pForm.Controls.OfType(Of TextBox)()
                                       pBox.Text = sText
                                   Next
                               End If
                               If eResult = DialogResult.OK AndAlso pForm.AcceptButton IsNot Nothing Then
                                   pForm.AcceptButton.PerformClick()
                               Else
                                   pForm.DialogResult = eResult
                               End If
                           End Sub, pAction)
    End Function

    ''' <summary>A private field of the window or a dialog (a menu item, a control, a layout manager), by its declared name.</summary>
    Public Function Member(Of T)(ByVal pObject As Object, ByVal sName As String) As T
        Dim pField As FieldInfo = pObject.GetType.GetField("_" & sName, BindingFlags.NonPublic Or BindingFlags.Instance)
        If pField Is Nothing Then pField = pObject.GetType.GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance)
        Return DirectCast(pField.GetValue(pObject), T)
    End Function

    ''' <summary>The texts of the tree's nodes, depth first, each indented two spaces a level.</summary>
    Public Function TreeText(ByVal pWindow As TOCWindow) As String
        Dim pLines As New List(Of String)
        Dim pWalk As Action(Of TreeNodeCollection, String) = Nothing
        pWalk = Sub(pNodes, sIndent)
                    For Each pNode As TreeNode In pNodes
                        pLines.Add(sIndent & pNode.Text)
                        pWalk(pNode.Nodes, sIndent & "  ")
                    Next
                End Sub
        pWalk(pWindow.tvwLayouts.Nodes, "")
        Return String.Join(vbLf, pLines)
    End Function

End Module
