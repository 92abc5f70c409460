' The three buttons close the dialog through their DialogResult: OK (配点 or 読取箇所編集), Retry
' (設定) and Cancel (破棄).
Public Class Dialog3
End Class
