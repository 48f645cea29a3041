''' <summary>Job 8 (Shift+F5 設定) and job 7 (F9 ＤＭ発行).</summary>
Public Class DmSettingsTests
    Public Sub New()
        subDB_Reset()
        subINI_Reset()
    End Sub

    Private Shared Sub subAnswer設定(ByVal strPrinter As String, ByVal blnOK As Boolean)
        gFormAnswers("FrmMT1054_設定") = Sub(frm)
                                            CType(frm, FrmMT1054_設定).cmbプリンター.Text = strPrinter
                                            CType(If(blnOK, frm.AcceptButton, frm.CancelButton), Button).PerformClick()
                                        End Sub
    End Sub

    <Fact>
    Public Sub Settings_OK_SavesPrinterAndShowsItInHeader_Cancel_ChangesNothing()
        Dim strHeader As String = Nothing
        RunProgram(Sub(frm)
                       subAnswer設定("PRN-A", True)
                       subPress(frm, 17)
                       strHeader = frm.CntHP.mcntHP_NAME(11)
                   End Sub)
        Assert.Equal("PRN-A", strHeader)
        Assert.Equal("PRN-A", gstrPrinterNm)
        Dim bytSaved As Byte() = File.ReadAllBytes(gstr画面定義)
        Assert.Contains("<Xmlプリンター>PRN-A</Xmlプリンター>", Shift_JIS.GetString(bytSaved))

        RunProgram(Sub(frm)
                       strHeader = frm.CntHP.mcntHP_NAME(11)
                       subAnswer設定("PRN-B", False)
                       subPress(frm, 17)
                   End Sub)
        Assert.Equal("PRN-A", strHeader)
        Assert.Equal(bytSaved, File.ReadAllBytes(gstr画面定義))
    End Sub
End Class
