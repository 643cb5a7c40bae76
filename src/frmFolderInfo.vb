Public Class frmFolderInfo
    Inherits System.Windows.Forms.Form
End Class
