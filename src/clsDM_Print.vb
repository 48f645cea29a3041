''' <summary>
''' ＤＭ発行: 会社 mintKaisya の顧客 mlngKyaku(0 .. mintKyaku_Max－1) のはがき宛名面を、顧客マスタの
''' 郵便番号・住所・氏名で gstrPrinterNm へ印字する。
''' </summary>
Public Class clsDM_Print
    Public mobjcommdb As clsCommDB
    Public mHeaderTitle As String
    Public mlng担当者 As Long
    Public mintDMType As Integer
    Public mintKaisya As Integer
    Public mlngKyaku() As Long
    Public mintKyaku_Max As Integer

    Public Sub SubDM_print_GO()
        Dim dtbDM As New DataTable
        Dim intI As Integer
        ' Every query adds its customer's row to the same dtbDM, so the report receives the
        ' customers in mlngKyaku order. A number missing from KMF adds no row.
        For intI = 0 To mintKyaku_Max - 1
            mobjcommdb.pfcSQL_Fill("SELECT KYAKU, NM, ZIP, ADDR1, ADDR2, ADDR3 FROM KMF WHERE KAISYA = :P1 AND KYAKU = :P2", dtbDM, mintKaisya, mlngKyaku(intI))
        Next
        Dim rpt As New RptMT1054_DM(dtbDM)
        rpt.Run()
        ' Prints straight to gstrPrinterNm, with no preview.
        rpt.Document.Print(gstrPrinterNm)
    End Sub
End Class
