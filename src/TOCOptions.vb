' An options dialog that loads the page-list settings from shared globals into its controls and
' writes them back on OK or Apply. Any edit to a control enables Apply. OK and Apply run the same
' save steps, but OK then disposes the form while Apply leaves it open. Only a change to page
' listing or to the page maximum refreshes a new DormeNiaManager. The click mode is saved
' silently, and Cancel disposes the form without saving.
Option Explicit On 

Public Class TOCOptions
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        txtMaxPages.Text = g_lListPagesMaximum
        chkShowPages.Checked = g_bListPages
        optSingleClick.Checked = g_bActivateOnSingleClick
        ' The double-click option gets the inverse of the stored flag, so exactly one of the two
        ' options reflects it.
        optDoubleClick.Checked = Not (g_bActivateOnSingleClick)
        ' This runs after the control assignments above, which may fire the change handlers that
        ' enable Apply, so the dialog opens with Apply disabled.
        btnApply.Enabled = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'save new property settings
        Dim bRefresh As Boolean = False
        Dim iMaxPages As Integer
        ' The comparison is with the stored global, so re-saving an unchanged checkbox causes no
        ' refresh.
        If chkShowPages.Checked <> g_bListPages Then
            g_bListPages = chkShowPages.Checked
            bRefresh = True
        End If
        ' Text that is not numeric, is zero or negative, or lies beyond Integer range, is ignored
        ' and the previous maximum stays. CInt rounds decimals, e.g. "3.7" gives 4 and "2.5" gives 2.
        If IsNumeric(txtMaxPages.Text) AndAlso Math.Abs(CDbl(txtMaxPages.Text)) < Integer.MaxValue Then
            iMaxPages = CInt(txtMaxPages.Text)
            If iMaxPages > 0 Then
                If iMaxPages <> g_lListPagesMaximum Then
                    g_lListPagesMaximum = iMaxPages
                    bRefresh = True
                End If
            End If
        End If
        ' The click mode is written on every save and never forces a refresh on its own.
        g_bActivateOnSingleClick = optSingleClick.Checked
        If bRefresh Then
            ' The refresh runs only after every global above has been updated.
            Dim oTOCManager As New DormeNiaManager
            oTOCManager.Refresh()
        End If
        Dispose()
    End Sub

    Private Sub chkShowPages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowPages.CheckedChanged
        btnApply.Enabled = True
    End Sub

    Private Sub txtMaxPages_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxPages.TextChanged
        btnApply.Enabled = True
    End Sub

    Private Sub optSingleClick_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSingleClick.CheckedChanged
        btnApply.Enabled = True
    End Sub

    Private Sub optDoubleClick_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDoubleClick.CheckedChanged
        btnApply.Enabled = True
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        'apply new property settings
        Dim bRefresh As Boolean = False
        Dim iMaxPages As Integer
        If chkShowPages.Checked <> g_bListPages Then
            g_bListPages = chkShowPages.Checked
            bRefresh = True
        End If
        ' This uses the same validation and rounding as OK, for example "0" or "-5" leaves the
        ' maximum unchanged.
        If IsNumeric(txtMaxPages.Text) AndAlso Math.Abs(CDbl(txtMaxPages.Text)) < Integer.MaxValue Then
            iMaxPages = CInt(txtMaxPages.Text)
            If iMaxPages > 0 Then
                If iMaxPages <> g_lListPagesMaximum Then
                    g_lListPagesMaximum = iMaxPages
                    bRefresh = True
                End If
            End If
        End If
        g_bActivateOnSingleClick = optSingleClick.Checked
        If bRefresh Then
            Dim oTOCManager As New DormeNiaManager
            oTOCManager.Refresh()
        End If
    End Sub
End Class
