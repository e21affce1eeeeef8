Public Class BuildTests

    <Fact>
    Public Sub WindowCreatedAsTheHostDoesShowsTheThreeGroups()
        Dim pApp As New ArcMapApplication
        Dim pWindow As New TOCWindow
        pWindow.OnCreate(pApp)
        Dim hWnd As Integer = pWindow.ChildHWND
        pWindow.RefreshTOC()
        Assert.Equal("Layouts", pWindow.Caption)
        Assert.Equal({"Page Layouts", "Map Series Layouts", "Book Layouts"}, pWindow.tvwLayouts.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
    End Sub

End Class
