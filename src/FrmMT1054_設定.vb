''' <summary>SKELETON (issue 6 completes it): 出力設定。</summary>
Public Class FrmMT1054_設定
    Inherits Form
End Class
