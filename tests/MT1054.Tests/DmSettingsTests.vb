Imports System.Drawing

''' <summary>Shift+F5 設定 and F9 ＤＭ発行.</summary>
Public Class DmSettingsTests
    Public Sub New()
        subDB_Reset()
        subINI_Reset()
    End Sub

    ''' <summary>
    ''' Registers, by the dialog's type name, what the test host does once the Shift+F5 settings
    ''' dialog shows: it sets the printer box text and clicks the accept or cancel button. It must
    ''' be registered before the key press, and RunProgram clears it after each run.
    ''' </summary>
    Friend Shared Sub subAnswer設定(ByVal strPrinter As String, ByVal blnOK As Boolean)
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
                       ' Key 17 is Shift+F5: (17 - 1) Mod 12 = 4 gives F1 + 4 = F5, and 17 > 12
                       ' adds Shift.
                       subPress(frm, 17)
                       strHeader = frm.CntHP.mcntHP_NAME(11)
                   End Sub)
        Assert.Equal("PRN-A", strHeader)
        Assert.Equal("PRN-A", gstrPrinterNm)
        Dim bytSaved As Byte() = File.ReadAllBytes(gstr画面定義)
        Assert.Contains("<Xmlプリンター>PRN-A</Xmlプリンター>", Shift_JIS.GetString(bytSaved))

        ' The second run reads header slot 11 before pressing anything, so it shows the printer
        ' loaded at start from the saved definition, and only then cancels a change to PRN-B.
        RunProgram(Sub(frm)
                       strHeader = frm.CntHP.mcntHP_NAME(11)
                       subAnswer設定("PRN-B", False)
                       subPress(frm, 17)
                   End Sub)
        Assert.Equal("PRN-A", strHeader)
        ' Cancel must leave the definition file byte for byte as the OK wrote it.
        Assert.Equal(bytSaved, File.ReadAllBytes(gstr画面定義))
    End Sub
End Class

''' <summary>F9 ＤＭ発行, one postcard a listed customer, printed to the printer set with Shift+F5.</summary>
Public Class DmTests
    Private ReadOnly mstrSpool As String

    Public Sub New()
        subDB_Reset()
        subINI_Reset()
        ' Printed pages go under this folder, in a subfolder named after the printer.
        mstrSpool = fncSpool_Reset("spool_dm")
    End Sub

    <Fact>
    Public Sub F9_PrintsOnePostcardPerListedCustomerToTheChosenPrinter()
        RunProgram(Sub(frm)
                       DmSettingsTests.subAnswer設定("PRN-DM", True)
                       subPress(frm, 17)
                       frm.txtランクFrom.Text = "3"
                       frm.txt順位From.Text = "10"
                       subPress(frm, 9)
                   End Sub)

        ' Five seeded customers were born in March, fewer than the top 10 asked for.
        Assert.Equal(5, gdtbMain.Rows.Count)
        ' The printer was set before F9, so the postcards land in PRN-DM's folder, one PNG each.
        Dim strPages As String() = Directory.GetFiles(Path.Combine(mstrSpool, "PRN-DM"), "*.png")
        Assert.Equal(5, strPages.Length)
        Using bmp As New Bitmap(strPages(0))
            Assert.True(bmp.Height > bmp.Width)     'はがき（縦）
        End Using
    End Sub

    <Fact>
    Public Sub DM_Page_HoldsPostalCodeAddressAndName()
        Dim dtb As New DataTable
        For Each strColumn In {"ZIP", "ADDR1", "ADDR2", "ADDR3", "NM"}
            dtb.Columns.Add(strColumn)
        Next
        dtb.Rows.Add("100-0001", "東京都千代田区 ", "千代田１－１", " ", "山田　太郎")
        Dim rpt As New RptMT1054_DM(dtb)
        rpt.Run()

        Dim pg = Assert.Single(rpt.Document.Pages)
        Assert.Equal({"〒100-0001", "東京都千代田区", "千代田１－１", "山田　太郎　様"}, pg.Texts.Select(Function(t) t.Text))
    End Sub
End Class
