' 終了処理中画面
' frmMain_Closed がメイン画面を隠した後に表示し、設定の保存と後片付けの間だけ見せる。
Public Class frmClose

End Class
