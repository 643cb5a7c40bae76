Public Class frmAddEdit2
    Inherits System.Windows.Forms.Form
End Class
