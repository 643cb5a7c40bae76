Public Class frmAddSearch
    Inherits System.Windows.Forms.Form
End Class
