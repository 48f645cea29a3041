Imports System.Data.OracleClient

''' <summary>
''' Globals, shared definitions and master-access objects of MT1054 お誕生日リスト, and its start.
''' </summary>
Public Module ModMT1054_Main
#Region "プログラム情報"
    ''' <summary>
    ''' gstrPGMID is shown in the settings dialog title.
    ''' </summary>
    Public gstrPGMID As String = "MT1054"
    Public gstrName As String = "お誕生日リスト"
    Public gstrVER As String = "Ver 1.00"
    ''' <summary>
    ''' The settings dialog joins this path directly with the definition file name, adding no
    ''' separator.
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    ''' <summary>
    ''' Updated by the settings dialog only after it saves, and shown in header slot 11.
    ''' </summary>
    Public gstrPrinterNm As String
    Public gintPrintType As Integer          '1:プレビュー 2:即印字 3:PDF
    Public gintRbnFlag1 As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
#End Region

#Region "ファンクションキー色"
    ''' <summary>
    ''' Each output kind has a background colour (B) and a foreground colour (F) for its key.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "共通設定ファイルの写し"
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' Frm顧客範囲 copies this on Load. A change made there stays in the form's own field.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    ''' <summary>
    ''' Frm顧客範囲 compares this with 99999. Any other value is written into both store boxes, which
    ''' are then locked.
    ''' </summary>
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
    Public gintIniDMType As Integer
#End Region

#Region "構造体"
    Public Structure ItemData
        Public lngKyaku As Long
        Public decKingaku As Decimal
    End Structure

    ''' <summary>
    ''' Frm顧客範囲 reads these fields. mintFlag 1 shows the item, and mintToTxtFlag 1 shows its To box.
    ''' mlngInitFrom and mlngInitTo give both the initial text and the allowed range. mintNnsMaxByte
    ''' sets the width, and mstrMemo1 is the guidance text.
    ''' </summary>
    Public Structure 項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    Public Structure CommandData
        Public mstrConnand As String
    End Structure

    ''' <summary>チェックボックス・ラジオボタンのグループ定義（選択肢 1～6）</summary>
    Public Structure ボックス項目Data
        ''' <summary>
        ''' 1 shows the group. For radio groups it also enables Rbn1Chg.
        ''' </summary>
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Each item has five fields, which fncBox_Item returns in the order Flag, X, Y, name, Chk.
        ''' </summary>
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure 帳票ヘッダー項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    Public Structure FromToData
        Public strFrom As String
        Public strTo As String
    End Structure
#End Region

#Region "共有データ"
    Public gItemData As ItemData
    ''' <summary>
    ''' The form loops 1 to 15, so element 0 is unused.
    ''' </summary>
    Public gudt項目Data(15) As 項目Data
    Public gudtCommandData(5) As CommandData
    ''' <summary>
    ''' Check-box groups 1 and 2, and radio groups 1 to 3, are used by index. Element 0 is unused.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As ボックス項目Data
    Public gudtラジオボックス項目Data(3) As ボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gdtbMain As New DataTable
    Public gdtbSname As New DataTable
    ''' <summary>
    ''' Created at module start but not opened here.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' Has no initializer. The Frm顧客範囲 constructor assigns it.
    ''' </summary>
    Public gcntFP As CntFP
#End Region

#Region "共通オブジェクト"
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTenpo
    Public gobjBunri As New clsBunri
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSyohn As New clsSyohn
    Public gobjKmf As New clsKmf
    Public gobjZipmf As New clsZipmf
    Public gobjSname As New clsSname
    Public gobjSystm As New clsSystm
    Public gobjDM_Print As New clsDM_Print
    ''' <summary>
    ''' Each form is created once as a module field, so every reference uses the same instance for
    ''' the life of the program.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrm集計合計 As New Frm集計合計
    Public gFrm顧客範囲 As New Frm顧客範囲
#End Region

    Public Sub Main()
        ' The message loop runs until mFrmMT1054 closes.
        Application.Run(New mFrmMT1054)
    End Sub
End Module
