''' <summary>
''' Progress window of a conversion. Exec_ve shows it modeless and writes the message to Label1
''' and the percentage to Label2 and ProgressBar1.
''' </summary>
Public Class frmRun
    Inherits System.Windows.Forms.Form

End Class
