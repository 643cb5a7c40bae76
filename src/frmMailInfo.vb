Public Class frmMailInfo
    Inherits System.Windows.Forms.Form
End Class
