' Drives a customer report built from a screen definition, a customer query and sales totals. Load
' opens or reuses the database connection, gives it and gobjCommDB to the shared master objects,
' reads the settings and the comma-field screen definition into the global item arrays, and builds
' the gdtbMain and gdtbSname tables. Shown sets up gFrm顧客範囲 and shows it modally; that form then
' calls back through four events, mainly gFrm顧客範囲_Out with a function-key number. Each output key
' runs one pipeline: gobjKmf fetches customers into gdtbMain, amounts from gFrm集計合計's output table
' are added, then a top-N cut by sort order and amount range. The result feeds preview, immediate
' print, PDF, CSV or the DM print object, and FormClosed writes settings back and releases every
' shared object.
Imports System.Data.OracleClient
Imports NnsTextBox
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' This form only hosts the work. It is a small shell with no taskbar entry, left enabled because
''' Mono ignores Close on a disabled form. The screen the user sees is gFrm顧客範囲, shown modally
''' from Shown, which disables this form meanwhile.
''' </summary>
Public Class mFrmMT1054
    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes the connection only in
    ''' that case, so a connection that was already open when Load ran stays open for its owner.
    ''' </summary>
    Private mblnDBOpen As Boolean
#Region " ■■■ INIファイルのXML宣言 ■■■ "
    ''' <summary>
    ''' Path relative to the application folder. subXml_画面定義_Read puts gstrAPL_PATH in front of it,
    ''' so the value must begin with a backslash. Shown also passes the same name to gFrm顧客範囲.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT1054_お誕生日リスト.xml"               '画面定義XMLファイル

    Private mstrXml画面定義_File As String                                          '画面定義XMLファイル(Full)

    ''' <summary>
    ''' Reading and writing of the definition file both use this encoding, so a file written by
    ''' subXML_NoFile reads back unchanged.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the raw definition strings after deserialization. subXml_to_項目Data splits each one on
    ''' commas into the global item arrays, and Shown reads Xmlプリンター for the header.
    ''' </summary>
    Public mXml画面定義 As XmlData

    ''' <summary>
    ''' Each member is one comma-separated definition line. XmlSerializer writes it as a child
    ''' element of the same name. The parsers skip field 0 of each line they read, and Xml名称 is
    ''' never parsed.
    ''' </summary>
    Structure XmlData
        Public Xml名称 As String                                                         'フォームName
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml誕生基準日 As String
        Public Xml年齢 As String
        Public Xml生年月日 As String
        Public Xml地区 As String
        Public Xmlランク As String
        Public Xml順位 As String
        Public Xml金額 As String
        Public Xml郵便 As String

        Public Xmlチェック1 As String
        Public Xmlチェック2 As String

        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        Public Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' Built once for XmlData and used both to read the file and to write the default one.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))
#End Region

#Region "フォーム変数定義 "
    '画面設定用変数
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    '画面設定用変数
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer

    'コマンドライン取得用
    Private mstrCommand As String

#End Region
#Region "宣言"
    'Fキー
    Private Const C_F終了 As Integer = 1
    ''' <summary>
    ''' Function-key numbers index the CntFP arrays and the range form's Fkey array. gFrm顧客範囲_Out
    ''' receives them as e.
    ''' </summary>
    Private Const C_F中止 As Integer = 3
    Private Const C_F印刷 As Integer = 5
    Private Const C_F即印刷 As Integer = 6
    Private Const C_FＰＤＦ As Integer = 7
    Private Const C_FＣＳＶ As Integer = 8
    Private Const C_FＤＭ As Integer = 9
    Private Const C_F実行 As Integer = 12
    Private Const C_F担当 As Integer = 13

    Private Const C_F設定 As Integer = 17

    ''' <summary>
    ''' Indexes into gudt項目Data. They follow the order in which subXml_to_項目Data parses the
    ''' definition lines, with index 0 for the title, so C_店舗 finds the store line at index 1.
    ''' </summary>
    Private Const C_店舗 As Integer = 1
    Private Const C_年月 As Integer = 2
    Private Const C_日付 As Integer = 3

    Private Const C_分類 As Integer = 4
    Private Const C_部門 As Integer = 5
    Private Const C_商品 As Integer = 6

    Private Const C_得意先 As Integer = 7
    Private Const C_誕生基準日 As Integer = 8
    Private Const C_年齢 As Integer = 9
    Private Const C_生年月日 As Integer = 10
    Private Const C_地区 As Integer = 11
    Private Const C_ランク As Integer = 12
    Private Const C_郵便 As Integer = 13
    Private Const C_順位 As Integer = 14

    Private Const C_金額 As Integer = 15

    Private Const C_担当者変更 As Integer = 91
    ''' <summary>
    ''' Indexes into the check-box definition array. Index 0 is not filled by the parser.
    ''' </summary>
    Private Const C_チェック1 As Integer = 1
    Private Const C_チェック2 As Integer = 2

    ''' <summary>
    ''' Indexes into the radio-group array. These are also the group numbers that gFrm顧客範囲_Rbn1Chg
    ''' tests in e.
    ''' </summary>
    Private Const C_ラジオ1 As Integer = 1
    Private Const C_ラジオ2 As Integer = 2
    Private Const C_ラジオ3 As Integer = 3

    '帳票ヘッダー
    Private Const C_ヘッダー1 As Integer = 1
    ''' <summary>
    ''' Indexes into gudt帳票ヘッダー項目Data, one for each header line A to D.
    ''' </summary>
    Private Const C_ヘッダー2 As Integer = 2
    Private Const C_ヘッダー3 As Integer = 3
    Private Const C_ヘッダー4 As Integer = 4
    '
    Private Const C_基本 As Integer = 0
    ''' <summary>
    ''' Values for gFrm集計合計.gintBaraType. sub集計合計_共通項目作成 uses C_基本.
    ''' </summary>
    Private Const C_バラ As Integer = 1
    ''' <summary>
    ''' The From/To constants are the Tag numbers of the range form's From and To boxes: item n has
    ''' From 2n - 1 and To 2n.
    ''' </summary>
    Private Const C_店舗F As Integer = 1
    Private Const C_年月F As Integer = 3
    Private Const C_日付F As Integer = 5
    Private Const C_分類F As Integer = 7
    Private Const C_部門F As Integer = 9
    Private Const C_商品F As Integer = 11
    Private Const C_得意先F As Integer = 13
    Private Const C_誕生基準日F As Integer = 15
    Private Const C_年齢F As Integer = 17
    Private Const C_生年月日F As Integer = 19
    Private Const C_地区F As Integer = 21
    Private Const C_ランクF As Integer = 23
    Private Const C_郵便F As Integer = 25
    Private Const C_順位F As Integer = 27
    Private Const C_金額F As Integer = 29
    Private Const C_店舗T As Integer = 2
    Private Const C_年月T As Integer = 4
    Private Const C_日付T As Integer = 6
    Private Const C_分類T As Integer = 8
    Private Const C_部門T As Integer = 10
    Private Const C_商品T As Integer = 12
    Private Const C_得意先T As Integer = 14
    Private Const C_誕生基準日T As Integer = 16
    Private Const C_年齢T As Integer = 18
    Private Const C_生年月日T As Integer = 20
    Private Const C_地区T As Integer = 22
    Private Const C_ランクT As Integer = 24
    Private Const C_郵便T As Integer = 26
    Private Const C_順位T As Integer = 28
    Private Const C_金額T As Integer = 30

#End Region
#Region "メインルーチン"
    ''' <summary>
    ''' Runs when Shown closes this form after the range dialog returns, or after a failed
    ''' definition read in Load. The staff number is stored with five digits, so 12 becomes 00012.
    ''' The CSV folder last chosen in subＣＳＶ書出処理 is written back along with it. All of this happens
    ''' before psb共通終了 runs.
    ''' </summary>
    Private Sub mFrmMT1054_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '共通項目をXmlへ書込み
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' From here on the shared objects are Nothing. gFrm顧客範囲_Lost returns early when it finds
        ' gFrm顧客範囲 already Nothing.
        gobjCommDB = Nothing
        gobjTenpo = Nothing      '店舗
        '79()(2004/10/15)マスタアクセス見直し
        gobjBunri = Nothing      '分類
        gobjBumon = Nothing      '部門
        gobjTanto = Nothing      '担当
        gobjSystm = Nothing      'システム('2011/7/27)
        gobjZipmf = Nothing      'Zipmf
        gobjSname = Nothing      '科目名称
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrm集計合計 = Nothing
        gFrm顧客範囲 = Nothing

    End Sub
    ''' <summary>
    ''' The order of steps matters. The application path must be set before the common start and the
    ''' definition read. mstrCommand must be read before subXml_画面定義_Read, which splits it into
    ''' gudtCommandData. The settings pass through CInt, CLng and CBool, so a non-numeric setting
    ''' raises an error here.
    ''' </summary>
    Private Sub mFrmMT1054_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrAPL_PATH = Application.StartupPath   'アプリケーションをインストールしているフォルダを取得

        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the whole process at once, without running FormClosed.
        If Not gobjCommDB.pfc共通開始() Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        'フォームを開く時に、DBをOPEN

        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False

        End If
        ' Every master object and helper form gets the same connection and the same gobjCommDB, so
        ' all of their queries run on one connection.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate    '店舗
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate    '分類
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate    '部門
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate    '担当
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate    '商品
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate      '顧客
        gobjZipmf.mcnnMate = gobjCommDB.mcnnMate      'Zipmf
        gobjSname.mcnnMate = gobjCommDB.mcnnMate    '科目名称
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate    'システム
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrm集計合計.gcnnMate = gobjCommDB.mcnnMate
        gFrm顧客範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjZipmf.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjDM_Print.mobjcommdb = gobjCommDB
        gFrm顧客範囲.gobjCommDB = gobjCommDB
        'SYSDATEを取得
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)

        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        ' CBool accepts True or False, and also numeric text in which 0 means False.
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        '2005/03/07
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)    'DMの時トータルページ有り？１：有り０：無し
        '---------------------
        gintIniDMType = CInt(gobjCommDB.Xml初期設定.XmlDMType)    '顧客種別（お客様種別参照)
        'コマンドの取得
        mstrCommand = Command()
        subXml_画面定義_Read()
        ' An unreadable definition file closes this form, and FormClosed has dropped the objects.
        If Me.IsDisposed Then Exit Sub
        ' The system record array is cleared first. Only element 0 is used, keyed by company
        ' number, and it supplies gint期首 and gint締日.
        gobjSystm.subシステム_Clear_All()            '('2011/7/27)
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()                  '期首・締日取得('2011/7/27)
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        '//////////////////////////////////////////////////////////
        subKingakuDataTable_Set()
        subGetSnameNM()             ' ＲＤテーブルの名前を取得する(2011/7/26)
    End Sub

    ''' <summary>
    ''' Sets up gFrm顧客範囲 and then blocks in ShowDialog until the user leaves it. Everything the user
    ''' does after that arrives through the four handlers registered here.
    ''' </summary>
    Private Sub FrmMT1054_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intI As Integer
        ' Mono raises Shown even for a form closed in Load.
        If Me.IsDisposed Then Exit Sub

        With gFrm顧客範囲
            '顧客範囲画面からのイベント通知を受けるメソッドを登録
            AddHandler .Frm顧客範囲_Out, AddressOf gFrm顧客範囲_Out
            AddHandler .Frm顧客範囲_Lost, AddressOf gFrm顧客範囲_Lost
            AddHandler .Frm顧客範囲_Rbn1Chg, AddressOf gFrm顧客範囲_Rbn1Chg
            AddHandler .Frm顧客範囲_ShownGo, AddressOf gFrm顧客範囲_ShownGo
            '画面定義ファイル名合わせ
            .mstr画面定義_File = mstr画面定義_File
            'コマンドデータ
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            ' Assigning an array copies only its reference. After these lines the range form and
            ' this form work on the same arrays, so the defaults set below and subCommand_処理 also
            ' write into the globals.
            .gudtCommandData = gudtCommandData
            'チェックボックス
            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            'ラジオボタン
            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            '画面項目
            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data
            'タイトル
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            '初期処理（スクリーン表示前にする処理）
            '会社名・プログラムID表示
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            '端末情報
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")

            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            'プリンタ名
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            '下部ファンクションキー設定
            .CntFP.mcntFP_Init()

            '共通ファンクションキー
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(C_FＤＭ) = True
            .CntFP.mcntFPstrL_NAME(C_FＤＭ) = "F9"
            .CntFP.mcntFPstrB_NAME(C_FＤＭ) = "ＤＭ発行"
            .CntFP.mcntFPcolBColor(C_FＤＭ) = Color.White
            .CntFP.mcntFPcolFColor(C_FＤＭ) = Color.Black


            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black
            ' Copies the first 24 enabled flags into the range form's Fkey array before the key
            ' bar is drawn.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            .CntFP.cntsubFP_Disp(1)

            ' Starts False so the first focus check in gFrm顧客範囲_Lost runs.
            .mblnChk_Cancel = False


            '画面項目設定
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            'ファンクションキー 活性・不活性
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_FＤＭ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True

            'ファンクションキー 設定
            .subFkey_Function()

            'ﾃﾞﾌｫﾙﾄ値の設定
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            .gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True
            subCommand_処理()

            '画面が表示される
            .ShowDialog()
            Me.Close()
        End With
    End Sub
#End Region
#Region "コマンドメソッド"
    ''' <summary>
    ''' Picks an option in radio group 2 from the first comma field of the command line, but only
    ''' when that group's flag in the definition is 1. The default definition sets that flag to 0,
    ''' so nothing changes with it. A String compared with Nothing is also equal for an empty
    ''' string, so a missing argument selects option 6, as do non-numeric text and any number
    ''' outside 1 to 5. For example, 3 ticks option 3, while 0, 7 or -1 tick option 6.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrm顧客範囲
            'コマンドから渡された値を取得。
            Dim intI As Integer = C_ラジオ2
            If .gudtラジオボックス項目Data(intI).mintFlag = 1 Then
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                ElseIf Not IsNumeric(gudtCommandData(1).mstrConnand) Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                Else
                    Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1
                            .gudtラジオボックス項目Data(intI).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(intI).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(intI).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(intI).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(intI).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(intI).mblnchkNm6_Chk = True
                    End Select
                End If
            End If

        End With
    End Sub
#End Region


    ''' <summary>
    ''' Builds the full path from the application folder. It then either deserializes the existing
    ''' file, or writes the defaults and parses them. Any exception in the Try shows message 90 and
    ''' closes this form, and Load checks IsDisposed right after. This includes errors raised while
    ''' splitting lines in subXml_to_項目Data, such as a non-numeric field or too few fields.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim objStreamReader As StreamReader

        'XMLファイル格納フォルダあり？
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            'XMLファイル存在
            objStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                'Read()関数でマッピングされたデータを取得
                mXml画面定義 = CType(serializer.Deserialize(objStreamReader), XmlData)
                ' The reader is closed before the parsing step starts.
                objStreamReader.Close()

                'XMLデータを項目定義へセット
                subXml_to_項目Data()
            Catch objException As Exception
                With gobjCommDB
                    'XMLファイルが開けない時　終了
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                objStreamReader.Close()
                Me.Close()
                Exit Sub
            End Try
        Else
            'XMLファイルなし
            'ユーザー環境にファイル生成する
            subXML_NoFile()

            'XMLデータを項目定義へセット
            subXml_to_項目Data()
        End If
    End Sub

    ''' <summary>
    ''' Fills every definition line with built-in defaults and saves them, so the next start reads
    ''' the same values from the file. Xml名称 is a column legend for the item lines. After the
    ''' placeholder come name, flag, key, X and Y position, index, tab stop, Home, order, note flag,
    ''' note text, ToTxtFlag, initial From and To, maximum bytes, copy flag and two memo fields,
    ''' which is the order sub各項目定義変換処理 reads.
    ''' </summary>
    Private Sub subXML_NoFile()
        mXml画面定義.Xml名称 = "Dummy,Name               ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,               ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,お 誕 生 日 リ ス ト                                             ,                  ,"
        ' Example: in the store line, field 2 is 0001, so mintFlag becomes 1 and sub集計合計_共通項目作成
        ' applies the store range. Fields 13 and 14 give an initial range of 0 to 99999, and field
        ' 15 gives a limit of 5 bytes.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:       ,0001,003,0220,0124,0001,0001,0003,00000,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:         ,0000,000,0220,0176,0000,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,最終売上日*:       ,0000,001,0220,0232,0000,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000008,00000000,最終売上日を設定してください。                                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:             ,0000,005,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:             ,0000,006,0220,0432,0000,0001,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:             ,0000,010,0220,0482,0000,0001,0101,00000,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:         ,0000,012,0220,0382,0000,0001,0022,00000,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml誕生基準日 = "Dummy,誕生基準日*: ,0000,000,0220,0257,0000,0001,0900,00000,0002,誕生基準日            ,000000000,0000000000000,0000099999999,0000000008,00000000,誕生基準日を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml年齢 = "Dummy,年齢 : 　  　　    ,0000,007,0220,0264,0000,0001,0999,00000,0000,年齢　　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,年齢を設定してください。　０－９９９         ,                  ,"
        mXml画面定義.Xml生年月日 = "Dummy,生年月日*: 　　,0000,000,0220,0282,0000,0001,0900,00000,0000,生年月日　            ,000000001,0000000000000,0000099999999,0000000008,00000000,生年月日を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml地区 = "Dummy,地区 :         　　,0001,020,0220,0224,0003,0001,0999,00000,0000,地区　                ,000000001,0000000000000,0000000099999,0000000005,00000001,地区を設定してください。　０－９９９９９         ,                  ,"
        ' This line defines the box that gFrm顧客範囲_Lost treats as the birth month. It allows 0 to
        ' 99 in 2 bytes, and the Lost check narrows the From box to 1 to 12.
        mXml画面定義.Xmlランク = "Dummy,誕生月 :         ,0001,000,0220,0184,0002,0001,0999,00000,0000,ランク　              ,000000000,0000000000000,0000000000099,0000000002,00000001,誕生月を設定してください。　０－９９         ,                  ,"
        mXml画面定義.Xml郵便 = "Dummy,郵便番号*:         ,0000,000,0220,0432,0000,0001,0241,00000,0000,郵便　                ,000000001,0000000000000,0000009999999,0000000008,00000000,郵便番号を設定してください。0-9999999 郵便局（上３桁)で検索できます。         ,                  ,"
        ' The top-N box, allowing 0 to 999. sub顧客実行処理 passes txt順位From to sub印刷対象ﾃﾞｰﾀ抽出.
        mXml画面定義.Xml順位 = "Dummy,上位何名 :         ,0001,008,0220,0304,0005,0001,0999,00000,0000,順位　　              ,000000000,0000000000000,0000000000999,0000000003,00000000,上位何名を設定してください。　０－９９９         ,                  ,"
        mXml画面定義.Xml金額 = "Dummy,売上金額 :         ,0001,000,0220,0264,0004,0001,0999,00000,0000,金額　　              ,000000001,0000000000000,0000099999999,0000000008,00000001,売上金額を設定してください。　０－９９９９９９９９         ,                  ,"

        '顧客種別
        mXml画面定義.Xmlチェック1 = "Use     ,0,顧客店舗,220,530,590,052,1,152,020,個別店舗  ,1,388,022,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        mXml画面定義.Xmlチェック2 = "使用禁止,0,顧客店舗,222,400,590,062,1,152,024,個別店舗  ,1,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"


        ' Options 1 to 5 here line up with the sort numbers that sub印刷対象ﾃﾞｰﾀ抽出 reads from
        ' gintRbnFlag1. 1 is last sale date descending, 2 customer number, 3 store, 4 area code
        ' and 5 amount descending.
        mXml画面定義.Xmlラジオ1 = "　Use     ,1,ソート順,080,420,900,052,1,150,020,最終売上日,1,300,020,得意先番号,1,450,020,店舗,1,600,020,地区,1,750,020,売上金額,0,588,024,NotUse  ,,,"
        ' Radio groups 2 and 3 have flag 0 in field 1, so subCommand_処理 leaves group 2 alone with
        ' these defaults.
        mXml画面定義.Xmlラジオ2 = "　使用禁止,0,期間指定,220,114,590,052,1,040,040,日 次     ,1,040,080,週        ,1,040,120,月　次    ,1,040,160,４半期    ,1,040,200,年　次    ,1,040,240,期間指定,,,"
        mXml画面定義.Xmlラジオ3 = "　仕様禁止,0,集計順位,820,340,190,240,1,040,030,商品番号  ,1,040,070,日次数量  ,1,040,110,日次金額  ,1,040,150,月次数量  ,1,040,190,月次金額  ,0,060,240,NotUse  ,,,"

        ' Header line A holds the same eight column names that fncCSV_Write_Title writes. The
        ' other header lines only need enough commas.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,得意先番号,得意先名称,住所,電話番号,店舗,地区,売上金額,生年月日,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""

        ' False overwrites any existing file of that name.
        Dim objStreamWriter As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        serializer.Serialize(objStreamWriter, mXml画面定義)

        objStreamWriter.Close()

    End Sub


    ''' <summary>
    ''' Splits each definition line on commas and stores the pieces. The item index passed equals
    ''' the C_ constant of that item. The command line is split last, into gudtCommandData.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '画面項目定義　項目の数だけ定義する。(CSVファイルのカラムと1:1の関係）
        Dim strData As String()

        gudt項目Data(0).mintHome = 14 'Homeキー処理 カンマ区切りカラム数

        'タイトル
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)
        '店舗
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)
        '年月
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)
        '日付
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)
        '分類
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 4)
        '部門
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 5)
        '商品
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 6)
        '得意先
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 7)
        '誕生基準日
        strData = Split(mXml画面定義.Xml誕生基準日, ",")
        sub各項目定義変換処理(strData, 8)
        '年齢
        strData = Split(mXml画面定義.Xml年齢, ",")
        sub各項目定義変換処理(strData, 9)
        '生年月日
        strData = Split(mXml画面定義.Xml生年月日, ",")
        sub各項目定義変換処理(strData, 10)
        '地区
        strData = Split(mXml画面定義.Xml地区, ",")
        sub各項目定義変換処理(strData, 11)
        'ランク
        strData = Split(mXml画面定義.Xmlランク, ",")
        sub各項目定義変換処理(strData, 12)
        '郵便
        strData = Split(mXml画面定義.Xml郵便, ",")
        sub各項目定義変換処理(strData, 13)
        '順位
        strData = Split(mXml画面定義.Xml順位, ",")
        sub各項目定義変換処理(strData, 14)
        '金額
        strData = Split(mXml画面定義.Xml金額, ",")
        sub各項目定義変換処理(strData, 15)

        'チェックボックス
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, C_チェック1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, C_チェック2)

        'ラジオボタン
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ3)

        '帳票ヘッダー項目
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        '帳票出力先プリンター
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'コマンド項目
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Copies at most the first five comma fields of the command line into gudtCommandData 1 to 5
    ''' and ignores the rest. An empty command line still splits into one empty field, so element 1
    ''' becomes an empty string. For example, 3,10 sets element 1 to 3 and element 2 to 10.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies fields 1 to 30 of one header line into the thirty name slots of the given header
    ''' index. Field 0 is skipped.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'データ格納
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)

            ' Every split string must have at least 31 fields, or this throws
            ' IndexOutOfRangeException.
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)

            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub

    ''' <summary>
    ''' Fields 1 and 3 to 6 go through CInt and each option flag through CBool, so the texts 0 and 1
    ''' are valid flags. A blank or non-numeric value in those fields throws. When the file was read
    ''' from disk, subXml_画面定義_Read turns that into message 90.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'データ格納
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            ' Each of the six options takes four fields (flag, X, Y, text), at fields 7 to 10, 11
            ' to 14 and so on up to 27 to 30.
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

        End With
    End Sub
    ''' <summary>
    ''' Uses the same field layout and conversions as the check-box parser, storing into the
    ''' radio-group array at the given group index.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        'データ格納
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

        End With
    End Sub
    ''' <summary>
    ''' Maps fields 1 to 18 of an item line onto one gudt項目Data entry. Numeric fields use CInt,
    ''' except initial From and To, which use CLng. A 13-digit value such as 9999999999999 in the
    ''' item line is beyond Integer's 2147483647.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = CInt(strData(12))
            .mlngInitFrom = CLng(strData(13))
            .mlngInitTo = CLng(strData(14))
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            ' Field 18 is the second memo field. Field 0 of every definition string is ignored.
            .mstrMemo2 = strData(18)
        End With
    End Sub
    ''' <summary>
    ''' Defines gdtbSname with a two-column key, MAIN then SUB, plus two name columns, then has
    ''' gobjSname fill it for the current company. Rows.Find on this table takes the two key values
    ''' in that order.
    ''' </summary>
    Private Sub subGetSnameNM()
        Dim pKeys(1) As DataColumn
        'データテーブルのスキーマ定義
        pKeys(0) = gdtbSname.Columns.Add("MAIN", GetType(Integer))                     'MAIN
        pKeys(1) = gdtbSname.Columns.Add("SUB", GetType(Long))                      'SUB
        gdtbSname.PrimaryKey = pKeys
        gdtbSname.Columns.Add("NM", GetType(String))
        gdtbSname.Columns.Add("NM2", GetType(String))
        ' 科目名称テーブル内容取得
        With gobjSname
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbSname)
        End With
    End Sub
#Region "CSV書出し処理"
    ''' <summary>
    ''' Shows message 26 and lets pfcCSV_Write_Main ask for the file. It then writes the heading,
    ''' the column names and one line for each gdtbMain row. The start folder is the last one used
    ''' when gintIniCSV_WRITE_Last is 1, otherwise the configured folder. The file name is the title
    ''' without spaces, an underscore, gstrPGMID and .csv.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        '"CSVファイル書込み共通処理"
        'ファンクションキー 不活性　⇒　活性
        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrm顧客範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        Call gobjCommDB.pfcCSV_Write_Main()

        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status                 'Set Status

        Select Case intStatus
            Case 0                                                              'ファイル指定ＯＫ
                ' Message 27 and saving the chosen folder happen only when the heading and every
                ' row were written. Any failure has already shown message 20 in a box.
                If fncCSV_Write_Head() Then
                    If fncCSV_Write_Item() Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1                                                              'ファイル指定はキャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2                                                              'ファイル指定はエラー
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else                                                           'ファイル指定はエラー
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Writes the title with the program ID in brackets, passing False, then the column-name line.
    ''' Returns True only when both writes succeed.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strWork As String = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWork) Then         'Title
            If fncCSV_Write_Title() Then

                fncCSV_Write_Head = True

            Else
                fncCSV_Write_Head = False

            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function
    ''' <summary>
    ''' The eight names follow the order in which fncCSV_Write_Item writes each row: KYAKU, NM, the
    ''' joined address, TEL, TENPO, CHIKU_NM, KINGAKU and TYMD.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strWork As String
        '項目名称のカンマ区切り
        strWork = "得意先番号,得意先名称,"

        strWork = strWork & "住所,電話番号,店舗,地区,売上金額,生年月日"


        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork) Then          'Title
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function
    ''' <summary>
    ''' Walks gdtbMain in row order, which sub印刷対象ﾃﾞｰﾀ抽出 has already arranged in the chosen sort
    ''' order. The progress bar updates row by row, with slot 0 holding the row count and slot 1 the
    ''' rows done.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim dtbKyaku As DataRow
        Dim strWork As String
        Dim intKomokuCnt As Integer
        intKomokuCnt = 0


        gFrm顧客範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrm顧客範囲.CntFP.mcntFPintPbar(1) = intKomokuCnt


        fncCSV_Write_Item = True
        For Each dtbKyaku In gdtbMain.Rows
            intKomokuCnt = intKomokuCnt + 1
            gFrm顧客範囲.CntFP.mcntFPintPbar(1) = intKomokuCnt
            gFrm顧客範囲.CntFP.cntsubFP_Disp(6)

            strWork = ""

            strWork = strWork & dtbKyaku("KYAKU").ToString & ","
            ' A double quote inside the name is doubled, so ab"c is written as "ab""c".
            strWork = strWork & """" & Replace(dtbKyaku("NM").ToString, """", """""") & ""","
            ' The three address parts are trimmed and joined with no separator before quoting.
            strWork = strWork & """" & Replace(CStr(dtbKyaku("ADDR1")).Trim & CStr(dtbKyaku("ADDR2")).Trim & CStr(dtbKyaku("ADDR3")).Trim, """", """""") & ""","
            strWork = strWork & dtbKyaku("TEL").ToString & ","
            strWork = strWork & dtbKyaku("TENPO").ToString & ","

            strWork = strWork & dtbKyaku("CHIKU_NM").ToString & ","
            strWork = strWork & dtbKyaku("KINGAKU").ToString & ","
            strWork = strWork & dtbKyaku("TYMD").ToString & ","

            ' Each row ends with a comma, so eight values make nine fields. Name and address are
            ' quoted, so a comma in them stays in its field. The first failed write stops the loop
            ' and returns False.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork) Then          '!--- Set Item
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit For
            End If
        Next
    End Function
#End Region
    ''' <summary>
    ''' Defines the gdtbMain columns, keyed by customer number KYAKU. Every column has a default, so
    ''' a new row holds 0 or an empty string in any column left unset. KINGAKU starts at 0 and
    ''' collects sales in subKingaku_Update.
    ''' </summary>
    Private Sub subKingakuDataTable_Set()
        '顧客
        gdtbMain.Clear()
        Dim KeyColum(0) As DataColumn
        KeyColum(0) = gdtbMain.Columns.Add("KYAKU", GetType(Long))


        With gdtbMain
            .Columns("KYAKU").DefaultValue = 0
            .PrimaryKey = KeyColum
            .Columns.Add("NM", GetType(String))
            .Columns("NM").DefaultValue = ""
            .Columns.Add("ADDR1", GetType(String))                              'ADDR1
            .Columns("ADDR1").DefaultValue = ""
            .Columns.Add("ADDR2", GetType(String))                              'ADDR2
            .Columns("ADDR2").DefaultValue = ""
            .Columns.Add("ADDR3", GetType(String))                              'ADDR3
            .Columns("ADDR3").DefaultValue = ""
            .Columns.Add("TEL", GetType(String))                                'TEL
            .Columns("TEL").DefaultValue = ""
            .Columns.Add("TENPO", GetType(Integer))                             '店舗 (顧客の店舗)
            .Columns("TENPO").DefaultValue = 0
            .Columns.Add("CHIKU_CD", GetType(Integer))                          '地区CD
            .Columns("CHIKU_CD").DefaultValue = 0
            .Columns.Add("CHIKU_NM", GetType(String))                           '地区
            .Columns("CHIKU_NM").DefaultValue = ""
            .Columns.Add("TYMD", GetType(Integer))                              '誕生日
            .Columns("TYMD").DefaultValue = 0                              '誕生日
            .Columns.Add("UDATE", GetType(Integer))                              '最終売上日付
            .Columns("UDATE").DefaultValue = 0

            .Columns.Add("KINGAKU", GetType(Decimal))                           '全体　明細（店別）売上金額
            .Columns("KINGAKU").DefaultValue = 0

        End With

    End Sub

    ''' <summary>
    ''' Passes every row of gFrm集計合計.gudtOutTable_1 to subRowData_Syori, one at a time. sub顧客実行処理
    ''' calls this right after the aggregate form returns.
    ''' </summary>
    Private Sub subdtbData_To_dtbKingaku_Syori()
        '集計合計のデータテーブルを1行ずつ読んでデータを振り分ける
        Dim intKensuu As Integer            'データテーブルの行数
        Dim intI As Integer
        With gFrm集計合計
            intKensuu = .gudtOutTable_1.Rows.Count
            For intI = 0 To intKensuu - 1 Step 1
                Call subRowData_Syori(.gudtOutTable_1.Rows(intI))
            Next intI
        End With

    End Sub
    ''' <summary>
    ''' Adds one aggregate row's sales to its customer in gdtbMain through the shared gItemData. The
    ''' amount is the sum of six columns. For example, URI_URKEI 1000, URI_OTAX 0, URI_ITAX 80,
    ''' URI_H_URKEI 200, URI_H_OTAX 0 and URI_H_ITAX 16 give 1296. A customer number missing from
    ''' gdtbMain is skipped, and several rows for one customer add up. Nothing is added unless
    ''' gblnItemTenpo or gblnAllTenpo is set.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal dROW As DataRow)
        '１行分を処理
        Dim primaryKey(0) As Object
        Dim row顧客DataRow As DataRow

        '項目毎に数量と金額を集計
        With gItemData
            .lngKyaku = CLng(dROW.Item("GKAYKU"))
            .decKingaku = CDec(dROW("URI_URKEI")) + CDec(dROW("URI_OTAX")) + CDec(dROW("URI_ITAX")) + (CDec(dROW("URI_H_URKEI")) + CDec(dROW("URI_H_OTAX")) + CDec(dROW("URI_H_ITAX")))
            '顧客データテーブル更新(内部処理)
            If gblnItemTenpo = True Or gblnAllTenpo = True Then
                '個別店舗・店舗合計を集計する場合

                'primary key設定
                primaryKey(0) = .lngKyaku

                '顧客データテーブルから行を検索
                row顧客DataRow = gdtbMain.Rows.Find(primaryKey)
                If Not row顧客DataRow Is Nothing Then
                    'データ有り 
                    Call subKingaku_Update(row顧客DataRow)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds gItemData.decKingaku to the row's KINGAKU. For example, 1296 already there plus 500
    ''' gives 1796.
    ''' </summary>
    Private Sub subKingaku_Update(ByVal rowFind As DataRow)
        'データテーブル(売上金額)更新(内部処理)
        With gItemData
            rowFind("KINGAKU") = CDec(rowFind("KINGAKU")) + .decKingaku
        End With
    End Sub
    ''' <summary>
    ''' Receives the function-key number from gFrm顧客範囲 and runs that key. Each output key first
    ''' checks the conditions, then rebuilds gdtbMain through sub顧客実行処理, and goes on only when
    ''' mdecRec_Cnt is above zero. gintPrintType is set to 1, 2 or 3 before mFrmRptPrint is shown.
    ''' </summary>
    Private Sub gFrm顧客範囲_Out(ByVal e As Integer)
        Dim frmPrtview As New mFrmRptPrint
        Dim intStatus As Integer
        Dim FrmMT1054_設定 As FrmMT1054_設定

        With gFrm顧客範囲

            '個数・パーセント初期化
            .CntFP.mcntFPintPbar(1) = 0
            ' The progress count and the message are cleared before every key, so output from an
            ' earlier key does not stay on screen.
            .CntFP.cntsubFP_Disp(6)
            'メッセージ初期化
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e
                Case C_F設定
                    ' The settings form runs modally, and the key bar is redrawn after it closes.
                    FrmMT1054_設定 = New FrmMT1054_設定
                    FrmMT1054_設定.ShowDialog()
                    FrmMT1054_設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了
                    ' The staff number held by the range form is copied back, so FormClosed saves
                    ' it.
                    glngIni担当者 = .glngIni担当者
                    ' Shown closes this form once ShowDialog returns; closing it here, while the
                    ' range form is still modal, leaves Mono's message loop running.
                    .Close()

                Case C_F印刷
                    'コマンドライン処理
                    If fnc実行条件チェック() Then
                        sub顧客実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1   'プレビュー
                            frmPrtview.ShowDialog()
                            frmPrtview = Nothing
                        End If
                    End If

                Case C_F即印刷
                    'コマンドライン処理
                    If fnc実行条件チェック() Then
                        sub顧客実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 2   '即印字
                            frmPrtview.ShowDialog()
                            frmPrtview = Nothing
                        End If
                    End If

                Case C_FＰＤＦ
                    'コマンドライン処理
                    If fnc実行条件チェック() Then
                        sub顧客実行処理()
                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) Then
                                    gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrm顧客範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF file dialog runs after the data is ready. Only status 0, a
                            ' chosen file, leads to the output form; a cancel or error leaves its
                            ' message shown.
                            intStatus = subPDFFile_Out()
                            If intStatus = 0 Then
                                gintPrintType = 3   'PDF
                                frmPrtview.ShowDialog()
                                frmPrtview = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrm顧客範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case C_FＣＳＶ
                    'コマンドライン処理
                    If fnc実行条件チェック() Then
                        sub顧客実行処理()
                        If mdecRec_Cnt > 0 Then
                            Call subＣＳＶ書出処理()
                        Else
                            ' With no rows the CSV key only clears the message, because sub顧客実行処理
                            ' has already reported the empty result.
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case C_FＤＭ
                    'コマンドライン処理
                    If fnc実行条件チェック() Then
                        sub顧客実行処理()
                        If mdecRec_Cnt > 0 Then
                            Call SubＤＭ発行処理()
                        End If
                    End If
            End Select
        End With
        e = Nothing
    End Sub
    ''' <summary>
    ''' Returns False with message 17 when the range form reports an input error through mblnERR_On,
    ''' or when neither customer-store check box is ticked. Otherwise it returns True. The check-box
    ''' test means at least one flag that subRowData_Syori needs will be set.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True
        With gFrm顧客範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
            If .chk1_1.Checked = False And .chk1_2.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With
    End Function
    ''' <summary>
    ''' Copies the customer numbers of gdtbMain, in their current row order, into gobjDM_Print and
    ''' starts the DM print. ReDim with upper bound n gives n + 1 slots, so for 3 rows slots 0 to 2
    ''' hold numbers and mintKyaku_Max is 3. The staff number is parsed from the header text, so
    ''' 00012 becomes 12. With no rows it shows a message and prints nothing.
    ''' </summary>
    Private Sub SubＤＭ発行処理()

        Dim intKensuu As Integer         'データテーブルの行数
        '顧客データテーブルから顧客ＣＤを取得
        intKensuu = gdtbMain.Rows.Count
        Dim intI As Integer          'Loopカウント
        Dim rowFind As DataRow   '検索結果

        intI = 0
        With gobjDM_Print
            .mHeaderTitle = gHeaderTitle          'ヘッダー
            .mlng担当者 = CLng(gFrm顧客範囲.CntHP.mcntHP_NAME(8)) '担当者
            .mintDMType = gintIniDMType     '顧客種別
            .mintKaisya = gintIni会社       '会社
            ReDim .mlngKyaku(intKensuu)     '顧客
            For intI = 0 To intKensuu - 1
                rowFind = gdtbMain.Rows(intI)
                .mlngKyaku(intI) = CLng(rowFind("KYAKU"))
            Next intI

            .mintKyaku_Max = intKensuu
            If intKensuu = 0 Then
                MsgBox("ＤＭ発行対象は、ありませんでした。")
                Exit Sub
            End If

            .SubDM_print_GO()
        End With
    End Sub
    ''' <summary>
    ''' Prepares gFrm集計合計 for one run. subPara_new resets it first, then it is set to show minimized
    ''' and given the data flags and the range conditions below.
    ''' </summary>
    Private Sub sub集計合計_共通項目作成()
        With gFrm集計合計
            .subPara_new()    '初期処理
            .gintDataTableNo = 1   'データテーブル名ﾌﾟﾛﾊﾟﾃｨセット
            .gintBaraType = C_基本
            .gblnFrmDisp = True    '帳票出力処理
            .WindowState = FormWindowState.Minimized '最小化
            '必要データ→True(データ取得フラグ)
            '不必要データ→False(データ取得フラグ)

            .gPara基本(12).intGroup = 0  '期間指定は、月次

            .gPara取得(1).blnGetFlag = True      '店舗コード
            .gPara取得(2).blnGetFlag = True      '店舗名称
            .gPara明細(5).blnGetFlag = True      '商品コード(分類)
            .gPara明細(11).blnGetFlag = True      '商品コード(部門)
            .gPara明細(12).blnGetFlag = True      '商品コード(商品)
            'インデックスヒント
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            '印刷店舗範囲
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                ' When the processing store is 99999, the boxes decide. From 0 with To at 99999 or
                ' more turns the store condition off, and anything narrower becomes the condition.
                ' Any other processing store fixes From and To to that store, so 12 gives 12 to 12
                ' whatever the boxes hold.
                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrm顧客範囲.txt店舗From.Text) = 0 And CLng(gFrm顧客範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CLng(gFrm顧客範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrm顧客範囲.txt店舗To.Text)
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If
            '印刷日付範囲  2005/03/02 追加
            .gPara基本(12).blnWhereFlag = True
            ' The date condition is always on and spans 1 to 99999999999999, so every positive
            ' date value of up to fourteen digits passes.
            .gPara基本(12).lngFrom = 1
            .gPara基本(12).lngTo = 99999999999999

            '地区（ｆｒｏｍ－ｔｏ）

            If gudt項目Data(C_地区).mintFlag = 1 Then

                ' The full area range, 0 to 99999 or more, adds no condition. A narrower range
                ' sets gPara基本(20).
                If CLng(gFrm顧客範囲.txt地区From.Text) = 0 And CLng(gFrm顧客範囲.txt地区To.Text) >= 99999 Then

                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = CLng(gFrm顧客範囲.txt地区From.Text)
                    .gPara基本(20).lngTo = CLng(gFrm顧客範囲.txt地区To.Text)
                End If
            End If

        End With
    End Sub
    ''' <summary>
    ''' Raised by the range form once it is shown. When the program runs for one store rather than
    ''' 99999, the store To box stops being an input (mintToTxtFlag 0), and the text in the
    ''' birth-month From box is selected.
    ''' </summary>
    Private Sub gFrm顧客範囲_ShownGo()
        'キック成功時に実行する処理
        If gintIni処理店舗 <> 99999 Then
            'キックされている店舗が99999でない場合、店舗Toは入力項目でなくする
            gFrm顧客範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrm顧客範囲.txtランクFrom.SelectAll()

        End If
    End Sub
    ''' <summary>
    ''' Called with the Tag of the box that lost focus. When mblnChk_Cancel is True the check is
    ''' skipped, and the flag is reset to False at the end of every call, so one cancel skips
    ''' exactly one check. For example, 13 sends focus back to the From box, and 5 passes.
    ''' </summary>
    Public Sub gFrm顧客範囲_Lost(ByVal e As Integer)
        'Interfaceから情報を受ける変数
        If gFrm顧客範囲 Is Nothing Then
            Return
        End If

        With gFrm顧客範囲
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case C_ランクF             'お誕生月（from）
                        ' The birth month must be 1 to 12. Otherwise (also empty or not numeric)
                        ' focus returns to the box.
                        If Val(.txtランクFrom.Text) >= 1 And Val(.txtランクFrom.Text) <= 12 Then
                        Else
                            .txtランクFrom.Focus()
                        End If

                End Select
            End If
            .mblnChk_Cancel = False
        End With

    End Sub
    ''' <summary>
    ''' Turns radio group e into gintRbnFlag1 from whichever of rbn1_1 to rbn1_5 is checked. Any
    ''' other state, including the sixth option, leaves 0. Every case reads the same five buttons.
    ''' sub印刷対象ﾃﾞｰﾀ抽出 maps 1 to 5 to its sort orders, and 0 gives an empty sort, so rows keep their
    ''' table order.
    ''' </summary>
    Public Sub gFrm顧客範囲_Rbn1Chg(ByVal e As Integer)
        gintRbnFlag1 = 0
        With gFrm顧客範囲
            Select Case e
                Case C_ラジオ1   'ソート順区分
                    If .rbn1_1.Checked Then
                        gintRbnFlag1 = 1
                    ElseIf .rbn1_2.Checked Then
                        gintRbnFlag1 = 2
                    ElseIf .rbn1_3.Checked Then
                        gintRbnFlag1 = 3
                    ElseIf .rbn1_4.Checked Then
                        gintRbnFlag1 = 4
                    ElseIf .rbn1_5.Checked Then
                        gintRbnFlag1 = 5
                    End If
                Case C_ラジオ2   '期間指定区分
                    If .rbn1_1.Checked Then
                        '期間指定区分を日次にする
                        gintRbnFlag1 = 1
                    ElseIf .rbn1_2.Checked Then
                        '期間指定区分を週次にする
                        gintRbnFlag1 = 2
                    ElseIf .rbn1_3.Checked Then
                        '期間指定区分を月次にする
                        gintRbnFlag1 = 3
                    ElseIf .rbn1_4.Checked Then
                        '期間指定区分を４半期にする
                        gintRbnFlag1 = 4
                    ElseIf .rbn1_5.Checked Then
                        '期間指定区分を年次にする
                        gintRbnFlag1 = 5
                    End If
                Case C_ラジオ3   '集計順位区分
                    If .rbn1_1.Checked Then
                        gintRbnFlag1 = 1
                    ElseIf .rbn1_2.Checked Then
                        gintRbnFlag1 = 2
                    ElseIf .rbn1_3.Checked Then
                        gintRbnFlag1 = 3
                    ElseIf .rbn1_4.Checked Then
                        gintRbnFlag1 = 4
                    ElseIf .rbn1_5.Checked Then
                        gintRbnFlag1 = 5
                    End If
                Case 4
                    If .rbn1_1.Checked Then
                        gintRbnFlag1 = 1
                    ElseIf .rbn1_2.Checked Then
                        gintRbnFlag1 = 2
                    ElseIf .rbn1_3.Checked Then
                        gintRbnFlag1 = 3
                    ElseIf .rbn1_4.Checked Then
                        gintRbnFlag1 = 4
                    ElseIf .rbn1_5.Checked Then
                        gintRbnFlag1 = 5
                    End If
                Case 5
                    If .rbn1_1.Checked Then
                        gintRbnFlag1 = 1
                    ElseIf .rbn1_2.Checked Then
                        gintRbnFlag1 = 2
                    ElseIf .rbn1_3.Checked Then
                        gintRbnFlag1 = 3
                    ElseIf .rbn1_4.Checked Then
                        gintRbnFlag1 = 4
                    ElseIf .rbn1_5.Checked Then
                        gintRbnFlag1 = 5
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Reuses the common file-dialog fields of gobjCommDB with a PDF filter and returns the status:
    ''' 0 file chosen, 1 cancelled, 2 or any other value an error. Unlike the CSV path, the start
    ''' folder is always gstrIniPDF_PATH and no last folder is stored.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        '"CSVファイル書込み共通処理"
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"       '2007/02/15 追加
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        Call gobjCommDB.pfcCSV_Write_Main()

        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status                 'Set Status

        Select Case intStatus
            Case 0                                                              'ファイル指定ＯＫ
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
            Case 1                                                              'ファイル指定はキャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2                                                              'ファイル指定はエラー
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else                                                           'ファイル指定はエラー
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
        Return intStatus
    End Function

    ''' <summary>
    ''' Runs the six steps counted in the progress bar, where slot 0 holds 6. It reads the check
    ''' boxes, fetches customers, prepares and runs the aggregate form, adds its amounts, then cuts
    ''' to the top N. The range boxes go through CInt and CDec, so each must hold a number.
    ''' </summary>
    Private Sub sub顧客実行処理()
        '顧客を得意先別の売上金額を計算し、当該得意先が対象かを判定する（内部処理)
        With gFrm顧客範囲
            '処理中顧客数を表示(顧客数、処理数）
            .CntFP.mcntFPintPbar(0) = 6                                   '処理数を設定
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            With gobjCommDB
                If .FncGET_MSG(37, 37) Then
                    gFrm顧客範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrm顧客範囲.CntFP.cntsubFP_Disp(5)
            End With
            '計算顧客区分設定(グローバル変数）
            gblnItemTenpo = gFrm顧客範囲.chk1_1.Checked
            gblnAllTenpo = gFrm顧客範囲.chk1_2.Checked
            gdtbMain.Clear()
            mdecRec_Cnt = 0
            '処理中顧客数を表示(顧客数、処理数）
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)
            '顧客データテーブルを作成
            With gobjKmf
                .sub顧客_Clear_All()
                .mintKaisya = gintIni会社

                ' Customers are selected by store range, area range and the From value of the
                ' birth-month box. Only From is passed for the month.
                .fncSQL_お誕生日ﾘｽﾄ(CInt(gFrm顧客範囲.txt店舗From.Text), CInt(gFrm顧客範囲.txt店舗To.Text), _
                                          CInt(gFrm顧客範囲.txt地区From.Text), CInt(gFrm顧客範囲.txt地区To.Text), _
                                           CInt(gFrm顧客範囲.txtランクFrom.Text), gdtbMain)
                ' Every fetched customer is counted here. sub印刷対象ﾃﾞｰﾀ抽出 replaces the count after
                ' the top-N cut.
                mdecRec_Cnt = gdtbMain.Rows.Count
            End With

            '処理中顧客数を表示(顧客数、処理数）
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)
            '売上金額データテーブル 初期化設定
            Call sub集計合計_共通項目作成()
            '処理中顧客数を表示(顧客数、処理数）
            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)
            '集計合計を実行
            With gFrm集計合計
                ' The aggregate form runs modally. Its gudtOutTable_1 is read as soon as it
                ' returns.
                .ShowDialog()
            End With


            'データテーブル作成 
            Call subdtbData_To_dtbKingaku_Syori()

            '処理中顧客数を表示(顧客数、処理数）
            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)
            '処理中顧客数を表示(顧客数、処理数）
            .CntFP.mcntFPintPbar(1) = 6
            .CntFP.cntsubFP_Disp(6)

            '印刷対象データ抽出 
            Call sub印刷対象ﾃﾞｰﾀ抽出(CInt(gFrm顧客範囲.txt順位From.Text))

            gFrm顧客範囲.CntFP.mcntFPstrMsg = ""                           '初期化
            gFrm顧客範囲.CntFP.cntsubFP_Disp(5)

            ' When no rows are left after the cut, message 15 is shown, focus returns to the first
            ' range box that can be edited, and the progress count is reset.
            If mdecRec_Cnt = 0 Then
                'データが取得できませんでした。
                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then
                        MsgBox(gobjCommDB.mstrMsg_1)
                    End If
                End With
                'メッセージを編集
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                '処理中顧客数を表示(顧客数、処理数）
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Applies the sort from gintRbnFlag1, keeps the top-N rows whose KINGAKU lies in the amount
    ''' boxes with both ends included, and then rebuilds gdtbMain as a new table whose rows are
    ''' stored in that order. Clone copies the columns and the key but no rows.
    ''' </summary>
    Private Sub sub印刷対象ﾃﾞｰﾀ抽出(ByVal intFromRank As Integer)
        Dim rowData As DataRow
        Dim dtbData As DataTable = gdtbMain.Clone
        Dim dtbShori As DataTable
        Dim intI As Integer
        Dim dvDefault As DataView
        Dim dvData As DataRowView
        Dim strSORT As String = ""

        ' An unset gintRbnFlag1 of 0 leaves strSORT empty, and an empty Sort keeps table order.
        Select Case gintRbnFlag1
            Case 1
                strSORT = "UDATE DESC"
            Case 2
                strSORT = "KYAKU ASC"
            Case 3
                strSORT = "TENPO ASC"
            Case 4
                strSORT = "CHIKU_CD ASC"
            Case 5
                strSORT = "KINGAKU DESC"

        End Select


        '開始順位ゼロ　⇒　印刷対象なし
        If intFromRank = 0 Then
            ' A top N of 0 leaves gdtbMain as it was and only sets the count to 0, so no output
            ' runs.
            mdecRec_Cnt = 0
            Exit Sub
        End If
        ' The top-N cut counts the first N rows in the chosen sort order. A row that fails the
        ' amount range still uses up one of the N places. Example: N = 3, amounts 500, 2000, 800,
        ' range 1000 to 99999999: only the 2000 row is kept.
        intFromRank -= 1
        gdtbMain.DefaultView.Sort = strSORT
        '顧客数分処理
        For intI = 0 To intFromRank
            ' Fewer rows than N end the loop early. For example, N = 10 with 4 rows reads rows 0
            ' to 3.
            If (gdtbMain.Rows.Count - 1) < intI Then
                Exit For
            End If
            rowData = gdtbMain.DefaultView(intI).Row

            '印刷抽出
            If CDec(rowData.Item("KINGAKU")) >= CDec(gFrm顧客範囲.txt金額From.Text) And CDec(rowData.Item("KINGAKU")) <= CDec(gFrm顧客範囲.txt金額To.Text) Then
                dtbData.ImportRow(rowData)
            Else
                Continue For
            End If
        Next
        'テーブルの入れ替え
        gdtbMain.Clear()  '初期化
        ' gdtbMain now refers to the new table, and the old one has been emptied.
        gdtbMain = dtbData

        dvDefault = gdtbMain.DefaultView

        ' A DataView orders only its own view, so the rows are copied in view order into a fresh
        ' clone to make Rows follow the sort for the CSV and DM loops.
        dtbShori = gdtbMain.Clone
        dvDefault.Sort = strSORT 'Name(項目名)
        For Each dvData In dvDefault
            dtbShori.ImportRow(dvData.Row)
        Next

        gdtbMain.Clear()
        gdtbMain = dtbShori

        ' This count controls every output in gFrm顧客範囲_Out.
        mdecRec_Cnt = gdtbMain.Rows.Count

    End Sub

End Class
