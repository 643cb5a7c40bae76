Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Security.Cryptography
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows form designer-generated code "

#End Region
End Class
