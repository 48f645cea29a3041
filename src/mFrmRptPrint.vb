''' <summary>SKELETON (issue 5 completes it): 帳票の表示・印字・PDF。</summary>
Public Class mFrmRptPrint
    Inherits Form
End Class
