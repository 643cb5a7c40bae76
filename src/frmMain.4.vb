Imports System
Imports System.io
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで必要です。"

#End Region

End Class
