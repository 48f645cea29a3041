''' <summary>The list under every output key: extraction, sales amounts, cut, sort, F8 ＣＳＶ.</summary>
Public Class ListTests
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "mt1054_list")
    Private ReadOnly mstrCSV As String = Path.Combine(mstrDir, "list.csv")
    ''' <summary>
    ''' Holds the footer message after each F8 press in one fncF8 call; xUnit builds a new instance
    ''' per test, so the list starts empty in each test.
    ''' </summary>
    Private ReadOnly mstrMsgs As New List(Of String)
    Private mblnItemTenpo As Boolean = True

    Public Sub New()
        subDB_Reset()
        subINI_Reset()
        gFileAnswers.Clear()
        ' A fresh folder, so File.Exists and GetFiles see only what this test's F8 wrote.
        If Directory.Exists(mstrDir) Then Directory.Delete(mstrDir, True)
        Directory.CreateDirectory(mstrDir)
    End Sub

    ''' <summary>Sets the ranges ("from-to"), birth month, top N and sort option, presses F8 once per
    ''' dialog answer (a path, or Nothing to cancel) keeping the message lines; returns the list.</summary>
    Private Function fncF8(ByVal strTenpo As String, ByVal strChiku As String, ByVal strTuki As String, ByVal strJuni As String,
                           ByVal strKingaku As String, ByVal intSort As Integer, ByVal ParamArray strAnswers() As String) As String
        RunProgram(Sub(frm)
                       ' Each range is split at "-": "0-99999" gives From 0 and To 99999. A string
                       ' without "-" throws, since Split then gives one element.
                       frm.txt店舗From.Text = Split(strTenpo, "-")(0) : frm.txt店舗To.Text = Split(strTenpo, "-")(1)
                       frm.txt地区From.Text = Split(strChiku, "-")(0) : frm.txt地区To.Text = Split(strChiku, "-")(1)
                       frm.txt金額From.Text = Split(strKingaku, "-")(0) : frm.txt金額To.Text = Split(strKingaku, "-")(1)
                       frm.txtランクFrom.Text = strTuki
                       frm.txt順位From.Text = strJuni
                       frm.chk1_1.Checked = mblnItemTenpo
                       Dim rbn() As RadioButton = {frm.rbn1_1, frm.rbn1_2, frm.rbn1_3, frm.rbn1_4, frm.rbn1_5}
                       ' Every option button is set, so exactly intSort's is checked for 1 to 5
                       ' and none for any other value; for example, 2 checks rbn1_2.
                       For intI As Integer = 0 To 4
                           rbn(intI).Checked = (intI + 1 = intSort)
                       Next
                       ' With no answers, one Nothing is queued, so F8 is pressed once and its
                       ' dialog is cancelled. The list is still extracted, which the sort and cut
                       ' tests rely on.
                       For Each strAnswer As String In If(strAnswers.Length = 0, {Nothing}, strAnswers)
                           ' Queued before the press, so the host's timer finds it when the save
                           ' dialog opens.
                           gFileAnswers.Enqueue(strAnswer)
                           subPress(frm, 8)
                           mstrMsgs.Add(frm.CntFP.mcntFPstrMsg)
                       Next
                   End Sub)
        ' Read after the run ends: code:amount pairs in list order, for example "1001:3780
        ' 1002:20520".
        Return String.Join(" ", gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) r("KYAKU") & ":" & r("KINGAKU")))
    End Function

    <Fact>
    Public Sub F8_WritesTheMonthsCustomersWithSummedSales()
        fncF8("0-99999", "0-99999", "3", "10", "0-99999999", 2, mstrCSV)

        Assert.Equal({"ＣＳＶファイルを書き出しました。"}, mstrMsgs)
        ' 1001's 3780 includes a 540 sale at store 2, as Ranges_LimitCustomersAndTheirSales shows
        ' 3240 for store 1 alone.
        Assert.Equal({"お誕生日リスト(MT1054)", "得意先番号,得意先名称,住所,電話番号,店舗,地区,売上金額,生年月日",
                      "1001,""山田　太郎"",""東京都千代田区千代田１－１"",03-1111-1111,1,中央地区,3780,19800315,",
                      "1002,""佐藤　花子"",""東京都渋谷区渋谷２－２ハイツ２０２"",03-2222-2222,1,北地区,20520,19750302,",
                      "1003,""鈴木　一郎"",""東京都新宿区新宿３－３"",03-3333-3333,2,中央地区,8640,19900328,",
                      "1004,""高橋　次郎"",""東京都豊島区池袋４－４"",03-4444-4444,3,南地区,540000,19850310,",
                      "1006,""伊藤　四郎"",""東京都立川市曙町６－６"",042-666-6666,1,東地区,108,19700303,"},
                     File.ReadAllLines(mstrCSV, Shift_JIS))
    End Sub

    <Theory>
    <InlineData(1, "1003:8640 1001:3780 1002:20520 1004:540000 1006:108")>
    <InlineData(2, "1001:3780 1002:20520 1003:8640 1004:540000 1006:108")>
    <InlineData(3, "1 1 1 2 3")>
    <InlineData(4, "1 1 2 3 4")>
    <InlineData(5, "1004:540000 1002:20520 1003:8640 1001:3780 1006:108")>
    Public Sub Sort_EachOption(ByVal intSort As Integer, ByVal strExpected As String)
        Dim strList As String = fncF8("0-99999", "0-99999", "3", "10", "0-99999999", intSort)
        ' Indexed by intSort, 0 to 5. Option 3 compares TENPO and option 4 compares CHIKU_CD,
        ' since customers sharing a value may come in either order; for example, option 3 expects
        ' "1 1 1 2 3".
        Dim strCol As String = {"", "", "", "TENPO", "CHIKU_CD", ""}(intSort)
        If strCol <> "" Then strList = String.Join(" ", gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) r(strCol)))   'ties keep no fixed order
        Assert.Equal(strExpected, strList)
    End Sub

    ''' <summary>
    ''' Top N is cut in the chosen order before the amount range. With the top 3 by code, 1001 to
    ''' 1003 are kept and the 5000 floor then drops 1001's 3780; with the top 3 by amount, 1004,
    ''' 1002 and 1003 remain.
    ''' </summary>
    <Theory>
    <InlineData("10", "5000-99999999", 2, "1002:20520 1003:8640 1004:540000")>
    <InlineData("10", "0-5000", 2, "1001:3780 1006:108")>
    <InlineData("3", "5000-99999999", 2, "1002:20520 1003:8640")>
    <InlineData("3", "0-99999999", 5, "1004:540000 1002:20520 1003:8640")>
    Public Sub Cut_TopNInTheChosenOrderThenAmountRange(ByVal strJuni As String, ByVal strKingaku As String, ByVal intSort As Integer, ByVal strExpected As String)
        Assert.Equal(strExpected, fncF8("0-99999", "0-99999", "3", strJuni, strKingaku, intSort))
    End Sub

    <Fact>
    Public Sub StoreTotalAlone_SumsTheSalesToo()
        ' chk1_2 starts checked (see Screen_BuiltFromDefaultDefinitions), so only it stays on; the
        ' amounts match those with both boxes on.
        mblnItemTenpo = False
        Assert.Equal("1001:3780 1002:20520 1003:8640 1004:540000 1006:108", fncF8("0-99999", "0-99999", "3", "10", "0-99999999", 2))
    End Sub

    <Fact>
    Public Sub Ranges_LimitCustomersAndTheirSales()
        'store 1: 1003 (store 2), 1004 (store 3) out and 1001's sale at store 2 not counted; area 1-2: 1006 (area 4) out
        Assert.Equal("1001:3240 1002:20520", fncF8("1-1", "1-2", "3", "10", "0-99999999", 2))
        ' Stores 2 to 3 keep only 1003 and 1004, and 1003's amount equals its all-store 8640.
        Assert.Equal("1003:8640 1004:540000", fncF8("2-3", "0-99999", "3", "10", "0-99999999", 2))
    End Sub

    <Theory>
    <InlineData("7", "10")>
    <InlineData("3", "0")>
    Public Sub NoCustomerInTheMonthOrTopZero_NoDataMessageAndNoFile(ByVal strTuki As String, ByVal strJuni As String)
        ' Month 7 has no birthdays in the seeded data, and top 0 keeps no one; either way the CSV
        ' answer is queued, but no file may appear.
        fncF8("0-99999", "0-99999", strTuki, strJuni, "0-99999999", 2, mstrCSV)
        ' gMessages holds message-box texts, while mstrMsgs holds the footer.
        Assert.Equal({"該当するデータがありません。"}, gMessages)
        Assert.False(File.Exists(mstrCSV))
    End Sub

    <Fact>
    Public Sub Dialog_CancelAndWrongName_MessageAndNoFile_ThenWritten()
        ' Three answers for three presses: a cancel, a .txt name that is refused, then the CSV
        ' path.
        fncF8("0-99999", "0-99999", "3", "10", "0-99999999", 2, Nothing, Path.Combine(mstrDir, "list.txt"), mstrCSV)
        Assert.Equal({"ファイルの指定をキャンセルしました。", "ファイルの指定に誤りがあります。", "ＣＳＶファイルを書き出しました。"}, mstrMsgs)
        Assert.Equal({mstrCSV}, Directory.GetFiles(mstrDir))
    End Sub
End Class
