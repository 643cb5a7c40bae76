' 処理中画面（インポート・インデックス再構築）
' Label1 に処理内容、Label2 に進捗率、Label3 に「%」を表示する。表示の更新は呼び出し側が行う。
Public Class frmRun

End Class
