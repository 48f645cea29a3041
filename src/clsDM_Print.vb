''' <summary>SKELETON (issue 6 completes it): ＤＭ発行。</summary>
Public Class clsDM_Print
    Public mobjcommdb As clsCommDB
    Public mHeaderTitle As String
    Public mlng担当者 As Long
    Public mintDMType As Integer
    Public mintKaisya As Integer
    Public mlngKyaku() As Long
    Public mintKyaku_Max As Integer

    Public Sub SubDM_print_GO()
    End Sub
End Class
