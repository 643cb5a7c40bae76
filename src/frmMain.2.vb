Option Explicit On 

Imports System.Windows.Forms

Imports vmgCollection.ListView
Imports System.io

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


End Class
