Imports System.Data.OracleClient

''' <summary>
''' 売上の集計合計: ShowDialog で、会社 gintIni会社 の売上 (URTZM) をフラグの立った条件で絞り、
''' 顧客 (GKAYKU) と取得・明細の項目ごとに合計して gudtOutTable_1 へ入れ、自分で閉じる。
''' </summary>
Public Class Frm集計合計
    Inherits Form
    ''' <summary>
    ''' Each element is addressed by a C_ constant. lngFrom and lngTo are used as inclusive BETWEEN
    ''' bounds only when blnWhereFlag is True.
    ''' </summary>
    Public Structure Para基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    Public Structure Para取得
        Public blnGetFlag As Boolean
    End Structure
    Public Structure Paraヒント
        Public strHinto As String
    End Structure
    Public gcnnMate As OracleConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gPara基本(30) As Para基本
    Public gPara取得(30) As Para取得
    Public gPara明細(30) As Para取得
    Public gParaヒント(10) As Paraヒント
    Public gudtOutTable_1 As New DataTable

    Private Const C_店舗 As Integer = 3
    Private Const C_日付 As Integer = 12
    Private Const C_地区 As Integer = 20

    ''' <summary>
    ''' ReDim without Preserve resets every element, so flags become False and strings Nothing.
    ''' Parameters must be set after this call.
    ''' </summary>
    Public Sub subPara_new()
        ReDim gPara基本(30)
        ReDim gPara取得(30)
        ReDim gPara明細(30)
        ReDim gParaヒント(10)
    End Sub

    Private Sub Frm集計合計_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Parameter :P1 is always the company. fncP appends each bound and returns a placeholder
        ' numbered by the new count, so placeholders match array order. For example, with the
        ' store and date flags on, the store gets :P2 and :P3, the date gets :P4 and :P5, and five
        ' values are passed.
        Dim objPara As New List(Of Object) From {gintIni会社}
        Dim fncP As Func(Of Long, String) = Function(lng)
                                                 objPara.Add(lng)
                                                 Return ":P" & objPara.Count
                                             End Function
        ' The hints are joined in index order directly after SELECT. Nothing entries add nothing.
        Dim strHinto As String = ""
        For Each udt As Paraヒント In gParaヒント
            strHinto &= udt.strHinto
        Next
        '取得・明細の項目 (SELECT と GROUP BY に同じ並び)
        Dim strKey As String = "URTZM.GKAYKU"
        If gPara取得(1).blnGetFlag Then strKey &= ", URTZM.TENPO"
        If gPara取得(2).blnGetFlag Then strKey &= ", T.NM"
        If gPara明細(5).blnGetFlag Then strKey &= ", URTZM.BUNRI"
        If gPara明細(11).blnGetFlag Then strKey &= ", URTZM.BUMON"
        If gPara明細(12).blnGetFlag Then strKey &= ", URTZM.SYOHN"
        ' The optional filters below are appended in a fixed order, store, date, then area, which
        ' sets their placeholder numbers.
        Dim strWhere As String = " WHERE URTZM.KAISYA = :P1"
        If gPara基本(C_店舗).blnWhereFlag Then
            strWhere &= " AND URTZM.TENPO BETWEEN " & fncP(gPara基本(C_店舗).lngFrom) & " AND " & fncP(gPara基本(C_店舗).lngTo)
        End If
        If gPara基本(C_日付).blnWhereFlag Then
            strWhere &= " AND URTZM.UDATE BETWEEN " & fncP(gPara基本(C_日付).lngFrom) & " AND " & fncP(gPara基本(C_日付).lngTo)
        End If
        If gPara基本(C_地区).blnWhereFlag Then      '顧客の地区 (KMF.CHIKU_CD)
            ' EXISTS keeps one URTZM row per sale even when several KMF rows match, so the sums
            ' are not multiplied.
            strWhere &= " AND EXISTS (SELECT 1 FROM KMF K WHERE K.KAISYA = URTZM.KAISYA AND K.KYAKU = URTZM.GKAYKU" &
                        " AND K.CHIKU_CD BETWEEN " & fncP(gPara基本(C_地区).lngFrom) & " AND " & fncP(gPara基本(C_地区).lngTo) & ")"
        End If
        ' A fresh table on each run keeps columns from an earlier key set out of the result.
        gudtOutTable_1 = New DataTable
        ' The alias TENPO_NM is added only in the SELECT list, and GROUP BY gets the plain column
        ' list. The LEFT JOIN keeps sales that have no TENPO row, and their TENPO_NM is null.
        gobjCommDB.pfcSQL_Fill("SELECT" & strHinto & " " & strKey.Replace("T.NM", "T.NM AS TENPO_NM") &
            ", SUM(URTZM.URKEI) AS URI_URKEI, SUM(URTZM.OTAX) AS URI_OTAX, SUM(URTZM.ITAX) AS URI_ITAX" &
            ", SUM(URTZM.H_URKEI) AS URI_H_URKEI, SUM(URTZM.H_OTAX) AS URI_H_OTAX, SUM(URTZM.H_ITAX) AS URI_H_ITAX" &
            " FROM URTZM LEFT JOIN TENPO T ON T.KAISYA = URTZM.KAISYA AND T.TENPO = URTZM.TENPO" &
            strWhere & " GROUP BY " & strKey, gudtOutTable_1, objPara.ToArray)
        ' Setting DialogResult ends ShowDialog, so the table is already filled when the caller
        ' resumes.
        DialogResult = DialogResult.OK      '閉じる (Load での Close は Mono のモーダルループを終わらせない)
    End Sub
End Class
