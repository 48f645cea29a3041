' Prints customer rows from the shared table gdtbMain as an ActiveReports document whose layout
' comes from an embedded .rpx resource. The constructor loads that layout and binds each declared
' section and control by its position. When the engine starts, DataInitialize fills the page
' header with the selection criteria and column captions, registers the unbound fields and sets
' the values that print unchanged on every record. FetchData then hands over one table row per
' call until the row count is reached, and Detail_Format bookmarks and shades each printed row.
' The row count, the row cursor and the shading counter are fields shared by these events, and the
' cursor is set only at construction, so each instance prints the table once.
#Region " インポート "

Imports MT1054.ModMT1054_Main
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

#End Region

Public Class RptMT1054_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "変数定義"

    ''' <summary>
    ''' Cursor into gdtbMain.Rows for FetchData: it holds the index of the next row to hand over and
    ''' also serves as the count sent to the progress display. Only this initialiser sets it, so a
    ''' second run on the same instance starts past the end and ends at once.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Counter for alternating row shading in Detail_Format. DataInitialize sets it to 0 before any
    ''' row prints, so this starting value of 1 is overwritten and the first printed row sees 0.
    ''' </summary>
    Dim i As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' The row count is read once, while the instance is being built, because field initialisers
    ''' run inside New. gdtbMain must already be assigned and filled before the report is created;
    ''' rows added afterwards are neither fetched nor counted by the progress bar.
    ''' </summary>
    Dim mintDitailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    ''' <summary>
    ''' Holds the row FetchData is currently copying into Fields; it is replaced on each call and
    ''' read nowhere else.
    ''' </summary>
    Dim mRow_Main As DataRow

#End Region

    ''' <summary>
    ''' The base ActiveReport is created first, then the section fields are cleared and
    ''' InitializeReport fills them and every control field from the embedded layout, so all
    ''' controls exist before DataInitialize sets their text and visibility.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'セクション初期化
        Me.ReportHeader = Nothing
        Me.PageHeader = Nothing
        Me.Detail = Nothing
        Me.PageFooter = Nothing
        Me.ReportFooter = Nothing

        InitializeReport()
    End Sub

#Region " ActiveReports 設計ツールで生成されたコード"

    ''' <summary>
    ''' The sections are declared WithEvents, so the assignment to Detail in InitializeReport is
    ''' what attaches the Detail_Format handler; without it rows would print with no bookmark or
    ''' shading.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter

    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH26 As DataDynamics.ActiveReports.Label
    Private lblH27 As DataDynamics.ActiveReports.Label
    Private lblH28 As DataDynamics.ActiveReports.Label
    Private lblH29 As DataDynamics.ActiveReports.Label
    Private lblH30 As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private txtADDR As DataDynamics.ActiveReports.TextBox
    Private txtTEL As DataDynamics.ActiveReports.TextBox
    Private txtK_TENPO As DataDynamics.ActiveReports.TextBox
    Private txtCHIKU_NM As DataDynamics.ActiveReports.TextBox
    Private txtKINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTYMD As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU_NM As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    'メモ: 次のプロシージャは ActiveReports デザイナで必要です
    '警告: 変更するには、ActiveReports デザイナを使用してください
    '      コード エディタを使用して修正しないでください。
    Public Sub InitializeReport()

        ' The layout is read from the embedded resource named by the root namespace plus the file
        ' name; the .rpx file must be compiled into the assembly under exactly this name for the
        ' section lookups below to find anything.
        Me.LoadLayout(Me.GetType, "MT1054.RptMT1054_Out.rpx")
        ' Sections are looked up by the names they carry in the layout file, so those names must
        ' stay exactly as written here.
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)

        ' Controls are bound by their position within the section, not by name: page header
        ' positions 0 to 88 must keep this order in the layout. Adding, removing or reordering a
        ' control in the designer shifts every later index, so a field can end up bound to the
        ' wrong control, or the CType fails when a Label position now holds a TextBox or Line.
        Me.lblH8 = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH20 = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH19 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.PageHeader.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.PageHeader.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        Me.txtHead = CType(Me.PageHeader.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(20), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.PageHeader.Controls(21), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(22), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(23), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(25), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(29), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(30), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.PageHeader.Controls(31), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.PageHeader.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = CType(Me.PageHeader.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(Me.PageHeader.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lblH21 = CType(Me.PageHeader.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lblH22 = CType(Me.PageHeader.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lblH23 = CType(Me.PageHeader.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lblH24 = CType(Me.PageHeader.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lblH25 = CType(Me.PageHeader.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lblH26 = CType(Me.PageHeader.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lblH27 = CType(Me.PageHeader.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lblH28 = CType(Me.PageHeader.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lblH29 = CType(Me.PageHeader.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lblH30 = CType(Me.PageHeader.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.PageHeader.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.PageHeader.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.PageHeader.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.PageHeader.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.PageHeader.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.PageHeader.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.PageHeader.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.PageHeader.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.PageHeader.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.PageHeader.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.PageHeader.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.PageHeader.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.PageHeader.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.PageHeader.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.PageHeader.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.PageHeader.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.PageHeader.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.PageHeader.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.PageHeader.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.PageHeader.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.PageHeader.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.PageHeader.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.PageHeader.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.PageHeader.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.PageHeader.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.PageHeader.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.PageHeader.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.PageHeader.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.PageHeader.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.PageHeader.Controls(74), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.PageHeader.Controls(75), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.PageHeader.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.PageHeader.Controls(77), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.PageHeader.Controls(78), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.PageHeader.Controls(79), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.PageHeader.Controls(80), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.PageHeader.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.PageHeader.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.PageHeader.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.PageHeader.Controls(84), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.PageHeader.Controls(85), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.PageHeader.Controls(86), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.PageHeader.Controls(87), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.PageHeader.Controls(88), DataDynamics.ActiveReports.Label)
        ' The detail section's nine text boxes are bound by positions 0 to 8; Detail_Format later
        ' reads the customer code and name from two of them.
        Me.txtADDR = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTEL = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtK_TENPO = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtCHIKU_NM = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtKINGAKU = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTYMD = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtKYAKU_NM = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtKYAKU_CD = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KEY = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        ' The report footer's total boxes, caption and line are bound by position as well,
        ' although DataInitialize sets the whole footer invisible before any data is fetched.
        Me.txtTOTAL_M_ZENNEN = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KINGAKU = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KOSU = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_ZENNEN = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KINGAKU = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KOSU = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_ZENNEN = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KINGAKU = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KOSU = CType(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = CType(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Line4 = CType(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

#Region " ＲＤＬＣイベント "

    ''' <summary>
    ''' Runs once when the engine starts, before the first FetchData call: it adjusts the
    ''' page-number area, fills the header's criteria and caption labels, hides the footer,
    ''' registers the thirteen unbound fields and sets those that stay the same on every record. The
    ''' fields must exist before FetchData assigns to them by name.
    ''' </summary>
    Private Sub RptMT1054_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        '改ページ数が1の場合、「1/1」を表示しない
        If gintIniTotalPage = 1 Then
            ' Only a total of exactly 1 takes this branch: the current-page box and Label5 are
            ' hidden and Label6 moves to a fixed left position. Zero or any larger total keeps the
            ' designer layout untouched.
            Label6.Left = 9.66
            ' Sets the total-page box's running summary to cover the whole report; this is changed
            ' only in the single-page case.
            Me.txtTotalPage.SummaryRunning = SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        '選択条件、項目名の全角☆での表示
        Call sub検索条件設定処理()
        'ヘッダー項目の表示名にデフォルト名称又は変換名称をセット
        Call subヘッダー項目設定処理()

        'フッダーテキストの表示
        ReportFooter.Visible = False

        'フィールドの追加
        Fields.Add("PGMID")
        ' These strings are also the keys used when values are assigned below and in FetchData, so
        ' a renamed field has to be changed in every place that names it.
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("KYAKU_CD")
        Fields.Add("KYAKU_NM")
        Fields.Add("ADDR")
        Fields.Add("TEL")
        Fields.Add("K_TENPO")
        Fields.Add("CHIKU_NM")
        Fields.Add("KINGAKU")
        Fields.Add("TYMD")

        'フィールドの割り当て
        i = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        '---------------------------------------
        'レポートヘッダーへの書き込み処理
        '---------------------------------------
        Fields("PGMID").Value = gstrPGMID
        ' These four header values are assigned once, before the first row, and FetchData never
        ' overwrites them, so every record carries the same program ID, version, sequence and
        ' print time.
        Fields("VER").Value = gstrVER
        ' The pattern has no grouping separator and one forced digit: a sequence of 0 prints as 0
        ' and 1234567 prints as 1234567.
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read a single time here, so every page shows the same print time however long the
        ' run takes.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        '進捗バーの表示カウント
        '共通部品の進捗バーカウント
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' Called by the engine once per record until EOF is set: each call copies row mintI of
    ''' gdtbMain into the fields, advances the cursor and updates the progress display. Rows are
    ''' taken in the table's current order, so any sorting has to be done on gdtbMain before
    ''' printing starts.
    ''' </summary>
    Private Sub RptMT1054_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        '○データテーブルより項目数分、順にデータを取り込んでいく

        If mintI > mintDitailMax - 1 Then
            ' The end is reached once the cursor passes the last index: with 3 rows the calls at
            ' mintI 0, 1 and 2 return data and the fourth call (3 > 2) ends the report; with an
            ' empty table the first call sees 0 > -1 and no detail row prints.
            eArgs.EOF = True
            Exit Sub
        End If

        ' Rows are addressed by index against the count taken at construction, so gdtbMain must
        ' keep all its rows until the report has finished running.
        mRow_Main = gdtbMain.Rows(mintI)

        '項目への割り当て
        Fields("TITLE").Value = gHeaderTitle
        ' KYAKU is printed as a plain integer without separators or padding, e.g. 1234567 stays
        ' 1234567 and 0 stays 0; TITLE just above receives the same gHeaderTitle on every row.
        Fields("KYAKU_CD").Value = Format(mRow_Main.Item("KYAKU"), "############0")
        Fields("KYAKU_NM").Value = mRow_Main.Item("NM")
        ' Each of the three address columns is trimmed and they are joined with no separator, so
        ' "A ", " B" and "" give "AB".
        Fields("ADDR").Value = CStr(mRow_Main.Item("ADDR1")).Trim & CStr(mRow_Main.Item("ADDR2")).Trim & CStr(mRow_Main.Item("ADDR3")).Trim
        Fields("TEL").Value = mRow_Main.Item("TEL")
        ' TENPO prints without leading zeros: 7 becomes 7 and 12345 stays 12345.
        Fields("K_TENPO").Value = Format(mRow_Main.Item("TENPO"), "####0")
        Fields("CHIKU_NM").Value = mRow_Main.Item("CHIKU_NM")
        ' KINGAKU gets thousands separators and at least one digit: 1234567 prints as 1,234,567
        ' and 0 as 0. Format returns a String, so this field carries text rather than a number.
        Fields("KINGAKU").Value = Format(mRow_Main.Item("KINGAKU"), "###,###,##0")
        ' For a numeric TYMD the zero placeholders pad to eight digits and insert slashes after
        ' the fourth and sixth, so 12345678 prints as 1234/56/78 and 1234567 as 0123/45/67.
        Fields("TYMD").Value = Format(mRow_Main.Item("TYMD"), "0000/00/00")

        ' The cursor advances only after the row has been copied, so it now equals the number of
        ' rows delivered, which is the value the progress display receives next.
        mintI += 1

        ' Slot 1 of the shared progress counter gets the delivered count, while DataInitialize
        ' stored the total row count in slot 0; with 200 rows the 50th call reports 50 against
        ' 200.
        gcntFP.mcntFPintPbar(1) = mintI
        Call gcntFP.cntsubFP_Disp(6)

        ' Clearing EOF tells the engine this call produced a record, so it formats a detail
        ' section and calls FetchData again.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' Runs as each detail section is formatted: it adds a navigation bookmark for the row and
    ''' picks the row's background from the shared counter i.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The bookmark text is built from the detail text boxes rather than from Fields, e.g. code
        ' 1234 and name X give "(得意先：1234)X"; one bookmark is added for each formatted row.
        Me.Detail.AddBookmark("(得意先：" & Me.txtKYAKU_CD.Text & ")" & Me.txtKYAKU_NM.Text)
        '背景色変更処理
        If i Mod 2 = 0 Then
            ' Even counts are shaded: DataInitialize starts i at 0, so printed rows 1, 3, 5 and so
            ' on get Gainsboro and rows 2, 4, 6 get no colour.
            Me.Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            ' Nothing assigned to a Color structure is Color.Empty, so odd-counted rows have no
            ' fill colour of their own.
            Me.Detail.BackColor = Nothing
        End If
        ' i grows by one for every detail formatted and is not reset within the report, so the
        ' stripe pattern runs straight across page breaks.
        i += 1
    End Sub

    ''' <summary>
    ''' Copies the thirty caption strings of entry 1 of gudt帳票ヘッダー項目Data into lblH1 to lblH30; only
    ''' that entry is read, so the array needs an index 1 filled before the report starts.
    ''' </summary>
    Private Sub subヘッダー項目設定処理()
        Dim Index As Integer
        Index = 1

        '各項目にデフォルト名称又は変換名称をセットする
        Me.lblH1.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm1
        Me.lblH2.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm2
        Me.lblH3.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm3
        Me.lblH4.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm4
        Me.lblH5.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm5
        Me.lblH6.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm6
        Me.lblH7.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm7
        Me.lblH8.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm8
        Me.lblH9.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm9
        Me.lblH10.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm10
        Me.lblH11.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm11
        Me.lblH12.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm12
        Me.lblH13.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm13
        Me.lblH14.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm14
        Me.lblH15.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm15
        Me.lblH16.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm16
        Me.lblH17.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm17
        Me.lblH18.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm18
        Me.lblH19.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm19
        Me.lblH20.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm20
        Me.lblH21.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm21
        Me.lblH22.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm22
        Me.lblH23.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm23
        Me.lblH24.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm24
        Me.lblH25.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm25
        Me.lblH26.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm26
        Me.lblH27.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm27
        Me.lblH28.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm28
        Me.lblH29.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm29
        Me.lblH30.Text = gudt帳票ヘッダー項目Data(Index).mstrHeaderNm30
    End Sub

    '************************************************************************************************
    '* 機能       : 検索条件等の設定処理
    '************************************************************************************************
    Private Sub sub検索条件設定処理()

        ' Fills the header's criteria area from the range form gFrm顧客範囲 in three loops: the first
        ' collects the From/To text of each flagged item, the second places flagged items into the
        ' numbered label groups 1 to 5, and the third writes the selected radio option into lbl11.
        ' The form and its item table must still be populated when DataInitialize runs.
        Dim Index As Integer = 0
        Dim Index2 As Integer = 0

        'Fromtoを保持
        Dim gudtFromToData(0) As FromToData

        ' Items are visited 1 to 15 and each item whose mintFlag is 1 appends one From/To pair,
        ' leaving slot 0 of the local array empty; with items 2 and 7 flagged, slot 1 holds the 年月
        ' range and slot 2 the 得意先 range, and unflagged items add nothing.
        For Index = 1 To 15

            With gFrm顧客範囲

                Select Case Index

                    Case 1
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ' ReDim Preserve grows the array by one while keeping the pairs
                            ' already stored; every case below repeats this step with its own pair
                            ' of form text boxes.
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt店舗From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt店舗To.Text
                        End If


                    Case 2
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt年月From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt年月To.Text
                        End If


                    Case 3
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt日付From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt日付To.Text
                        End If


                    Case 4
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt分類From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt分類To.Text
                        End If


                    Case 5
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt部門From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt部門To.Text
                        End If


                    Case 6
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt商品From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt商品To.Text
                        End If


                    Case 7
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt得意先From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt得意先To.Text
                        End If

                    Case 8
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt誕生基準日From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt誕生基準日To.Text
                        End If


                    Case 9
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt年齢From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt年齢To.Text
                        End If


                    Case 10 '生年月日
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt生年月日From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt生年月日To.Text
                        End If

                    Case 11
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt地区From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt地区To.Text
                        End If


                    Case 12 'ランクコード
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txtランクFrom.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txtランクto.Text
                        End If


                    Case 13 '郵便区
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt郵便From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt郵便To.Text
                        End If


                    Case 14
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt順位From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt順位To.Text
                        End If


                    Case 15 '金額
                        If .gudt項目Data(Index).mintFlag = 1 Then
                            Index2 = Index2 + 1
                            ReDim Preserve gudtFromToData(Index2)
                            gudtFromToData(Index2).strFrom = gFrm顧客範囲.txt金額From.Text
                            gudtFromToData(Index2).strTo = gFrm顧客範囲.txt金額To.Text
                        End If


                End Select
            End With
        Next Index

        ' Resetting to 0 is required: without it the second loop would start from the first loop's
        ' final count and index past the array's last slot.
        Index2 = 0
        For Index = 1 To 15

            With gFrm顧客範囲

                ' Each flagged item reads the slot the first pass gave it, counted again in the
                ' same item order.
                If .gudt項目Data(Index).mintFlag = 1 Then Index2 = Index2 + 1
                ' The label group is chosen by mintIndex, the item's display position, not by its
                ' item number: item 7 with mintIndex 1 fills lbl1, lbl1From and lbl1To from its
                ' own slot. A flagged item whose mintIndex is outside 1 to 5 still advances Index2
                ' but shows nothing.
                Select Case .gudt項目Data(Index).mintIndex
                    Case 1

                        ' The flag is tested again because the Select runs for every item; an
                        ' unflagged item whose mintIndex is 1 to 5 leaves that group's labels as
                        ' laid out.
                        If .gudt項目Data(Index).mintFlag = 1 Then

                            ' The Kara separator and the To label are shown only when
                            ' mintToTxtFlag is 1, so a single-value criterion prints just its name
                            ' and From text.
                            If .gudt項目Data(Index).mintToTxtFlag = 1 Then
                                lbl1Kara.Visible = True
                                lbl1To.Visible = True
                                lbl1To.Text = gudtFromToData(Index2).strTo
                            End If
                            lbl1.Visible = True
                            lbl1From.Visible = True
                            ' Every asterisk is removed from the item name before display, e.g.
                            ' "*店舗" prints as "店舗".
                            lbl1.Text = Replace(.gudt項目Data(Index).mstrName, "*", "")
                            lbl1From.Text = gudtFromToData(Index2).strFrom

                        End If

                    Case 2

                        If .gudt項目Data(Index).mintFlag = 1 Then
                            If .gudt項目Data(Index).mintToTxtFlag = 1 Then
                                lbl2Kara.Visible = True
                                lbl2To.Visible = True

                                lbl2To.Text = gudtFromToData(Index2).strTo
                            End If
                            lbl2.Visible = True
                            lbl2From.Visible = True
                            lbl2.Text = Replace(.gudt項目Data(Index).mstrName, "*", "")
                            lbl2From.Text = gudtFromToData(Index2).strFrom
                        End If


                    Case 3

                        If .gudt項目Data(Index).mintFlag = 1 Then

                            If .gudt項目Data(Index).mintToTxtFlag = 1 Then
                                lbl3Kara.Visible = True
                                lbl3To.Visible = True
                                lbl3To.Text = gudtFromToData(Index2).strTo
                            End If
                            lbl3.Visible = True
                            lbl3From.Visible = True
                            lbl3.Text = Replace(.gudt項目Data(Index).mstrName, "*", "")
                            lbl3From.Text = gudtFromToData(Index2).strFrom
                        End If

                    Case 4

                        If .gudt項目Data(Index).mintFlag = 1 Then

                            If .gudt項目Data(Index).mintToTxtFlag = 1 Then
                                lbl4Kara.Visible = True
                                lbl4To.Visible = True
                                lbl4To.Text = gudtFromToData(Index2).strTo
                            End If
                            lbl4.Visible = True
                            lbl4From.Visible = True
                            lbl4.Text = Replace(.gudt項目Data(Index).mstrName, "*", "")
                            lbl4From.Text = gudtFromToData(Index2).strFrom
                        End If

                    ' Position 5 is the last group this loop fills; the lbl6 to lbl10 groups are
                    ' bound in InitializeReport but get no text in this method.
                    Case 5

                        If .gudt項目Data(Index).mintFlag = 1 Then

                            If .gudt項目Data(Index).mintToTxtFlag = 1 Then
                                lbl5Kara.Visible = True
                                lbl5To.Visible = True
                                lbl5To.Text = gudtFromToData(Index2).strTo
                            End If
                            lbl5.Visible = True
                            lbl5From.Visible = True
                            lbl5.Text = Replace(.gudt項目Data(Index).mstrName, "*", "")
                            lbl5From.Text = gudtFromToData(Index2).strFrom
                        End If


                End Select

            End With

        Next Index

        ' Only entry 1 of gudtラジオボックス項目Data is acted on; when its mintFlag is 1, lbl11 becomes
        ' visible and shows the group name, two spaces and the option picked by gintRbnFlag1.
        For Index = 1 To 2

            If Index = 1 Then

                With gudtラジオボックス項目Data(Index)

                    If .mintFlag = 1 Then
                        lbl11.Visible = True
                        ' gintRbnFlag1 selects one of five option names: a value of 3 with group
                        ' name G and third option O gives "G  O"; any value outside 1 to 5 leaves
                        ' lbl11 visible with its layout text unchanged.
                        If gintRbnFlag1 = 1 Then
                            lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                        ElseIf gintRbnFlag1 = 2 Then
                            lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                        ElseIf gintRbnFlag1 = 3 Then
                            lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                        ElseIf gintRbnFlag1 = 4 Then
                            lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                        ElseIf gintRbnFlag1 = 5 Then
                            lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                        End If
                    End If
                End With

            ElseIf Index = 2 Then

            End If

        Next Index

    End Sub

#End Region

End Class
