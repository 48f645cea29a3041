''' <summary>Job 8 (Shift+F5 設定) and job 7 (F9 ＤＭ発行).</summary>
Public Class DmSettingsTests
    Public Sub New()
        subDB_Reset()
        subINI_Reset()
    End Sub

    Private Shared Function fncAnswer設定(ByVal strPrinter As String, ByVal result As DialogResult) As Func(Of Form, Boolean)
        Return Function(frm)
                   Dim frm設定 = TryCast(frm, FrmMT1054_設定)
                   If frm設定 Is Nothing Then Return False
                   frm設定.cmbプリンター.Text = strPrinter
                   CType(If(result = DialogResult.OK, frm設定.AcceptButton, frm設定.CancelButton), Button).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub Settings_OK_SavesPrinterAndShowsItInHeader_Cancel_ChangesNothing()
        Dim strHeader As String = Nothing
        RunProgram(Sub(frm)
                       gFormAnswers.Add(fncAnswer設定("PRN-A", DialogResult.OK))
                       subPress(frm, 17)
                       strHeader = frm.CntHP.mcntHP_NAME(11)
                   End Sub)
        Assert.Equal("PRN-A", strHeader)
        Assert.Equal("PRN-A", gstrPrinterNm)
        Dim bytSaved As Byte() = File.ReadAllBytes(gstr画面定義)
        Assert.Contains("<Xmlプリンター>PRN-A</Xmlプリンター>", Shift_JIS.GetString(bytSaved))

        RunProgram(Sub(frm)
                       strHeader = frm.CntHP.mcntHP_NAME(11)
                       gFormAnswers.Add(fncAnswer設定("PRN-B", DialogResult.Cancel))
                       subPress(frm, 17)
                   End Sub)
        Assert.Equal("PRN-A", strHeader)
        Assert.Equal(bytSaved, File.ReadAllBytes(gstr画面定義))
    End Sub
End Class
