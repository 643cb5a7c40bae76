Public Class frmClose
    Inherits System.Windows.Forms.Form
End Class
