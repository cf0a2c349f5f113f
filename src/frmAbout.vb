''' <summary>
''' Version window: the program's name and the assembly's version.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblVersion.Text = "バージョン " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

End Class
