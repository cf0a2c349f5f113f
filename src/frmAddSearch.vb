''' <summary>
''' Search dialog of the address book: selects in frmAdd.ListView1 the rows whose name or
''' address holds the text, and closes on a match so that F3 in the list steps through them.
''' </summary>
Public Class frmAddSearch
    Inherits System.Windows.Forms.Form

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim litem As ListViewItem
        Dim first As ListViewItem = Nothing

        If txtSearch.Text = "" Then
            MessageBox.Show("検索する文字列を入力して下さい。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        frmAdd.ListView1.BeginUpdate()
        For Each litem In frmAdd.ListView1.Items
            litem.Selected = InStr(litem.SubItems(1).Text, txtSearch.Text) > 0 Or InStr(litem.SubItems(2).Text, txtSearch.Text) > 0
            If litem.Selected And first Is Nothing Then first = litem
        Next
        frmAdd.ListView1.EndUpdate()

        If first Is Nothing Then
            MessageBox.Show("該当するアドレスは見つかりませんでした。　　", "検索", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        first.Focused = True
        frmAdd.ListView1.EnsureVisible(first.Index)
        selIndex = 0
        Me.Close()
    End Sub

End Class
