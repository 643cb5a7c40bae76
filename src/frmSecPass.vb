Public Class frmSecPass
    Inherits System.Windows.Forms.Form
End Class
