Public Class frmRegist
    Inherits System.Windows.Forms.Form
End Class
