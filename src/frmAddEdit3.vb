Public Class frmAddEdit3
    Inherits System.Windows.Forms.Form
End Class
