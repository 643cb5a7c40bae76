Public Class frmSecurity
    Inherits System.Windows.Forms.Form
End Class
