' Replacement for the BASP21 mail component (COM, ProgId "basp21"), which does not exist on this
' machine. Only the members the program calls: ReadMail, SortMail and Replace.
<System.Runtime.InteropServices.ProgId("basp21")>
Public Class basp21

    Public Function ReadMail(ByVal path As String, ByVal headers As String, ByVal dir As String) As Object
        Throw New NotImplementedException()
    End Function

    Public Function SortMail(ByVal folder As String, ByVal key As String, Optional ByVal order As Object = Nothing, Optional ByVal filter As String = "") As Object
        Throw New NotImplementedException()
    End Function

    Public Function Replace(ByVal cmd As String, ByVal text As String) As String
        Throw New NotImplementedException()
    End Function

    ' 保存されたメールの本文（デコード済み）
    Friend Shared Function BodyText(ByVal path As String) As String
        Throw New NotImplementedException()
    End Function

End Class
