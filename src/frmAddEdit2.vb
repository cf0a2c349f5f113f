''' <summary>
''' Entry dialog of the address book. It opens with addExecName and addExecAddress; OK stores
''' the boxes back into them, and any other close sets addExecMode to "cancel".
''' </summary>
Public Class frmAddEdit2
    Inherits System.Windows.Forms.Form

    Private Sub frmAddEdit2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtName.Text = addExecName
        txtAddress.Text = addExecAddress
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If Trim(txtAddress.Text) = "" Then
            MessageBox.Show("アドレスを入力して下さい。　　", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtAddress.Focus()
            Exit Sub
        End If
        addExecName = txtName.Text
        addExecAddress = txtAddress.Text
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmAddEdit2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.DialogResult <> DialogResult.OK Then
            addExecMode = "cancel"
        End If
    End Sub

End Class
