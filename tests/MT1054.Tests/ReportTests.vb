Imports System.Drawing
Imports System.Text.RegularExpressions
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>The list shown (F5), printed (F6) and written as PDF (F7), and the report's own rules.</summary>
Public Class ReportTests
    Private ReadOnly mstrSpool As String

    Public Sub New()
        subDB_Reset()
        subINI_Reset()
        mstrSpool = fncSpool_Reset("spool_test")
    End Sub

    ''' <summary>Every input as the user sets it: March, all stores and areas, any amount, the top strTop, sort option intSort (0: none).</summary>
    Private Shared Sub subInputs(ByVal frm As Frm顧客範囲, ByVal intSort As Integer, Optional ByVal strTop As String = "10")
        ' Sets the boxes directly, without subInput, so no leave checks run.
        frm.txt店舗From.Text = "0" : frm.txt店舗To.Text = "99999"
        frm.txt地区From.Text = "0" : frm.txt地区To.Text = "99999"
        frm.txtランクFrom.Text = "3" : frm.txt順位From.Text = strTop
        frm.txt金額From.Text = "0" : frm.txt金額To.Text = "99999999"
        frm.chk1_1.Checked = True
        Dim rbn As RadioButton() = {frm.rbn1_1, frm.rbn1_2, frm.rbn1_3, frm.rbn1_4, frm.rbn1_5}
        ' With 0, no option button is touched, and only the flag below says that none is chosen.
        If intSort > 0 Then rbn(intSort - 1).Checked = True
        gintRbnFlag1 = intSort      'what the sort group reports to the shell
    End Sub

    ''' <summary>Presses F5 and returns the pages of the preview it opens; the preview is then closed.</summary>
    Private Shared Function fncPreview(ByVal frm As Frm顧客範囲) As List(Of Page)
        Dim lstPages As List(Of Page) = Nothing
        ' Registered before F5, so the host's timer, on finding the preview, takes its viewer's
        ' pages and then closes it; if no preview shows, Nothing is returned.
        gFormAnswers("mFrmRptPrint") = Sub(f) lstPages = f.Controls.OfType(Of Viewer).Single.Document.Pages
        subPress(frm, 5)
        Return lstPages
    End Function

    ''' <summary>The texts on the line of the page where strFirst stands, left to right, trimmed.</summary>
    Private Shared Function fncLine(ByVal pg As Page, ByVal strFirst As String) As String()
        ' The line is every text whose top equals exactly that of the first text reading strFirst;
        ' First throws if strFirst is absent.
        Dim sngTop As Single = pg.Texts.First(Function(t) t.Text.Trim = strFirst).Bounds.Top
        Return pg.Texts.Where(Function(t) t.Bounds.Top = sngTop).OrderBy(Function(t) t.Bounds.Left).Select(Function(t) t.Text.Trim).ToArray
    End Function

    ''' <summary>The customer codes of the page's lines, in order.</summary>
    Private Shared Function fncCodes(ByVal pg As Page) As List(Of PageText)
        ' Four characters: 1, 2 or 3, then 0, then two digits. This matches 1001 and 3040 but not
        ' 99999 or 1975/03/02.
        Return pg.Texts.Where(Function(t) t.Text Like "[123]0##").ToList
    End Function

    <Fact>
    Public Sub F5_PreviewShowsTheListInTheChosenOrderUntilClosed()
        Dim lstPages As List(Of Page) = Nothing
        Dim blnBack As Boolean
        RunProgram(Sub(frm)
                       subInputs(frm, 1)
                       lstPages = fncPreview(frm)
                       ' The range screen is still visible after the preview closed, so F5 returns
                       ' to it.
                       blnBack = frm.Visible
                   End Sub)

        Assert.True(blnBack)
        Dim pg As Page = Assert.Single(lstPages)
        Assert.Equal({"1003", "1001", "1002", "1004", "1006"}, fncCodes(pg).Select(Function(t) t.Text))    '最終売上日の降順
        Dim strLine As String() = fncLine(pg, "1002")
        Assert.Equal({"1002", "佐藤　花子", "東京都渋谷区渋谷２－２ハイツ２０２", "03-2222-2222", "1", "北地区"}, strLine.Take(6))
        ' Only the shape is checked: digits grouped by commas, for example 20520 as 20,520.
        Assert.Matches("^\d{1,3}(,\d{3})*$", strLine(6))
        Assert.Equal("1975/03/02", strLine(7))
        Assert.Equal({"得意先番号", "得意先名称", "住所", "電話番号", "店舗", "地区", "売上金額", "生年月日"}, fncLine(pg, "得意先番号"))
        Assert.Equal({"ID :", "MT1054", "VER :", "Ver 1.00", "SEQ :", "0"}, fncLine(pg, "ID :"))
        Assert.Equal("お 誕 生 日 リ ス ト", fncLine(pg, "お 誕 生 日 リ ス ト").First)
        Assert.Matches("^印字日時 : \d{4}年\d\d月\d\d日 \d\d:\d\d:\d\d$", fncLine(pg, "お 誕 生 日 リ ス ト").Last)
        Assert.Equal({"頁 :", "1", "/", "1"}, fncLine(pg, "頁 :"))
        ' 条件: From/To の項目は「から」付き、誕生月・上位何名は From のみ
        Assert.Equal({"店舗コード:", "0", "から", "99999", "誕生月 :", "3", "地区 :", "0", "から", "99999", "売上金額 :", "0", "から", "99999999"}, fncLine(pg, "店舗コード:"))
        Assert.Equal({"上位何名 :", "10"}, fncLine(pg, "上位何名 :"))
        Assert.Equal({"ソート順  最終売上日"}, fncLine(pg, "ソート順  最終売上日"))
    End Sub

    <Fact>
    Public Sub F6_PrintsOnePngPerPageToTheDefaultPrinter()
        RunProgram(Sub(frm)
                       subInputs(frm, 2)
                       subPress(frm, 6)
                   End Sub)

        ' No printer was chosen (subModule_Reset empties gstrPrinterNm), so pages go to the
        ' default subfolder; Assert.Single demands exactly one page.
        Dim strFile As String = Assert.Single(Directory.GetFiles(Path.Combine(mstrSpool, "default"), "*.png"))
        Using bmp As New Bitmap(strFile)
            Assert.True(bmp.Width > bmp.Height)     'A4 横
        End Using
    End Sub

    <Fact>
    Public Sub F7_WritesThePdfToTheChosenFile()
        Dim strPdf As String = Path.Combine(gstrAppDir, "report_test.pdf")
        ' Deleted first, so a file left by an earlier run cannot pass the test.
        File.Delete(strPdf)
        gFileAnswers.Enqueue(strPdf)
        RunProgram(Sub(frm)
                       subInputs(frm, 2)
                       subPress(frm, 7)
                   End Sub)

        ' ASCII is enough to see the PDF header, the page tree and the trailer markers.
        Dim strText As String = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(strPdf))
        Assert.StartsWith("%PDF-1.4", strText)
        Assert.Contains("/Type /Pages /Kids [3 0 R] /Count 1", strText)
        Assert.EndsWith("%%EOF" & vbLf, strText)
    End Sub

    <Fact>
    Public Sub Conditions_FixedStoreShowsTheStoreWithoutTo()
        Dim lstPages As List(Of Page) = Nothing
        RunProgram(Sub(frm)
                       subInputs(frm, 1)
                       lstPages = fncPreview(frm)
                   End Sub, Sub() gintIni処理店舗 = 2)

        Assert.Equal({"店舗コード:", "0", "誕生月 :", "3", "地区 :", "0", "から", "99999"}, fncLine(lstPages(0), "店舗コード:").Take(8))
    End Sub

    <Fact>
    Public Sub Conditions_EachShownItemShowsItsOwnRange_WhenAreaAndAmountAreOff()
        RunProgram(Sub(frm) Return)
        ' In the <Xml地区> and <Xml金額> entries that start with Dummy, the 0001 after the next field
        ' becomes 0000. ${1} keeps the matched prefix, so "<Xml地区>Dummy,caption,0001" would read
        ' "<Xml地区>Dummy,caption,0000".
        File.WriteAllText(gstr画面定義, Regex.Replace(File.ReadAllText(gstr画面定義, Shift_JIS), "(<Xml(地区|金額)>Dummy,[^,]*,)0001", "${1}0000"), Shift_JIS)
        Dim lstPages As List(Of Page) = Nothing
        RunProgram(Sub(frm)
                       subInputs(frm, 2)
                       lstPages = fncPreview(frm)
                   End Sub)

        ' The line now ends with the store and birth-month conditions, each with its own range.
        Assert.Equal({"店舗コード:", "0", "から", "99999", "誕生月 :", "3"}, fncLine(lstPages(0), "店舗コード:"))
        Assert.Equal({"上位何名 :", "10"}, fncLine(lstPages(0), "上位何名 :"))
    End Sub

    <Fact>
    Public Sub SortText_ShowsTheChosenOptionOrTheGroupNameAlone()
        Dim lstSort As New List(Of String)
        RunProgram(Sub(frm)
                       ' All three in one run: 5 and 3 show their option's text, and 0 shows the
                       ' group name alone.
                       For Each intSort As Integer In {5, 3, 0}
                           subInputs(frm, intSort)
                           lstSort.Add(fncPreview(frm)(0).Texts.Single(Function(t) t.Text.StartsWith("ソート順")).Text)
                       Next
                   End Sub)

        Assert.Equal({"ソート順  売上金額", "ソート順  店舗", "ソート順"}, lstSort)
    End Sub

    <Fact>
    Public Sub MoreRowsThanAPage_PagesRepeatTheHeaderAndShadeEveryOtherLine()
        ' Adds 40 customers, 3001 to 3040, at store 1 and area 1, born 19800301 + N Mod 28, so
        ' every one falls in March: N = 1 gives 19800302 and N = 28 gives 19800301.
        subDB_Reset(strMore:="INSERT INTO KMF (KAISYA, KYAKU, NM, TENPO, CHIKU_CD, TYMD) SELECT 1, 3000 + N, '顧客' || N, 1, 1, 19800301 + MOD(N, 28) FROM generate_series(1, 40) N;")
        Dim lstPages As List(Of Page) = Nothing
        RunProgram(Sub(frm)
                       ' Top 999 keeps all 45 customers, more than one page holds.
                       subInputs(frm, 2, "999")
                       lstPages = fncPreview(frm)
                       ' F6 after the preview prints to PRN2, set by onLoad.
                       subPress(frm, 6)
                   End Sub, Sub() gstrPrinterNm = "PRN2")

        Assert.Equal(2, lstPages.Count)
        Dim lstCodes As List(Of PageText) = lstPages.SelectMany(Function(pg) fncCodes(pg)).ToList
        ' Codes run on across pages: the five seeded customers, then 3001 to 3040.
        Assert.Equal({1001, 1002, 1003, 1004, 1006}.Concat(Enumerable.Range(3001, 40)), lstCodes.Select(Function(t) CInt(t.Text)))
        Assert.Equal({"頁 :", "2", "/", "2"}, fncLine(lstPages(1), "頁 :"))
        Assert.Equal({"得意先番号", "得意先名称"}, fncLine(lstPages(1), "得意先番号").Take(2))
        ' 1行目から1行おきに網掛け（ページをまたいでも続く）
        Dim intRow As Integer = 0
        ' intRow is not reset per page, so the shading continues across the page break. Each pixel
        ' is taken 3 px left of the code text's right edge and 2 px below its top, and compared as
        ' ARGB because Color equality also compares names.
        For Each pg As Page In lstPages
            For Each t As PageText In fncCodes(pg)
                Dim col As Color = pg.Image.GetPixel(CInt(t.Bounds.Right) - 3, CInt(t.Bounds.Top) + 2)
                Assert.Equal(If(intRow Mod 2 = 0, Color.Gainsboro, Color.White).ToArgb, col.ToArgb)
                intRow += 1
            Next
        Next
        ' Two PNGs: the printout has as many pages as the preview.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(mstrSpool, "PRN2"), "*.png").Length)
    End Sub
End Class
