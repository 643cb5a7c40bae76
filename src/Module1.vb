''' <summary>
''' Holds shared form references and the mode, name and address exchanged with the address edit
''' dialog.
''' </summary>
Module Module1

    ' フォーム参照用（他のフォームから操作するため）
    Public frm1 As frmMain
    Public frm2 As New frmFind
    Public frm3 As frmMain
    Public frmAdd As frmAddEdit

    ' アドレス帳 追加・修正画面とのやり取り用
    Public addExecMode As String
    Public addExecName As String
    Public addExecAddress As String

End Module
