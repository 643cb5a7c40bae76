Public Class frmRun
    Inherits System.Windows.Forms.Form
    Friend Label1 As New Label, Label2 As New Label, Label3 As New Label, ProgressBar1 As New ProgressBar
End Class
