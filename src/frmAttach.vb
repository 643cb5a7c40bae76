Public Class frmAttach
    Inherits System.Windows.Forms.Form
End Class
