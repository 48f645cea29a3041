Imports System.Data.OracleClient

''' <summary>マスタアクセスの共通部分: 共有する接続と共通処理。</summary>
Public Class clsMaster
    ''' <summary>
    ''' The shown queries all run through mobjcommDB.pfcSQL_Fill and so use that object's
    ''' connection. mobjcommDB must be assigned before any query method is called.
    ''' </summary>
    Public mcnnMate As OracleConnection
    Public mobjcommDB As clsCommDB
End Class

'店舗
Public Class clsTenpo
    Inherits clsMaster
End Class

'分類
Public Class clsBunri
    Inherits clsMaster
End Class

'部門
Public Class clsBumon
    Inherits clsMaster
End Class

'商品
Public Class clsSyohn
    Inherits clsMaster
End Class

'郵便番号
Public Class clsZipmf
    Inherits clsMaster
End Class

'担当者
Public Class clsTanto
    Inherits clsMaster
    Public mintKaisya As Integer

    ''' <summary>担当者マスタにあれば True。</summary>
    Public Function fnc担当者_Chk(ByVal lngTanto As Long) As Boolean
        ' The rows go into a throwaway table. The result is True when at least one row matches
        ' both the company and the staff number.
        Return mobjcommDB.pfcSQL_Fill("SELECT TANTO FROM TANTO WHERE KAISYA = :P1 AND TANTO = :P2", New DataTable, mintKaisya, lngTanto) > 0
    End Function
End Class

'システム
Public Class clsSystm
    Inherits clsMaster
    Public Structure SYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer        '期首
        Public mintSIME As Integer          '締日
    End Structure
    ''' <summary>
    ''' A one-element array, and only element 0 is used. Set mintKAISYA in it before calling
    ''' fncシステム_get.
    ''' </summary>
    Public mudtSYSTM(0) As SYSTM

    Public Sub subシステム_Clear_All()
        ' ReDim without Preserve zeroes element 0, including mintKAISYA, so the company must be
        ' set again afterwards.
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>会社 mudtSYSTM(0).mintKAISYA の期首・締日を読む。無い時 False。</summary>
    Public Function fncシステム_get() As Boolean
        Dim dtb As New DataTable
        ' When there is no row, the result is False and the previous HAJIME and SIME stay in
        ' place.
        If mobjcommDB.pfcSQL_Fill("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :P1", dtb, mudtSYSTM(0).mintKAISYA) = 0 Then
            Return False
        End If
        mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("HAJIME"))
        mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("SIME"))
        Return True
    End Function
End Class

'科目名称
Public Class clsSname
    Inherits clsMaster
    Public mintKaisya As Integer

    Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
        ' Rows are added to the caller's dtb in MAIN, SUB order. The result is True when the
        ' company has at least one row.
        Return mobjcommDB.pfcSQL_Fill("SELECT MAIN, SUB, NM, NM2 FROM SNAME WHERE KAISYA = :P1 ORDER BY MAIN, SUB", dtb, mintKaisya) > 0
    End Function
End Class

'顧客
Public Class clsKmf
    Inherits clsMaster
    ''' <summary>
    ''' Bound as :P6, so that the join reads only the area names from SNAME.
    ''' </summary>
    Public Const C_地区名称 As Integer = 20          'SNAME.MAIN: 地区
    Public mintKaisya As Integer

    Public Sub sub顧客_Clear_All()
        mintKaisya = 0
    End Sub

    ''' <summary>
    ''' 店舗・地区の範囲にあって、誕生日 (TYMD yyyymmdd) が intTuki 月の顧客を得意先番号順に dtb へ。
    ''' </summary>
    Public Function fncSQL_お誕生日ﾘｽﾄ(ByVal intTenpoF As Integer, ByVal intTenpoT As Integer, ByVal intChikuF As Integer, ByVal intChikuT As Integer, ByVal intTuki As Integer, ByVal dtb As DataTable) As Integer
        ' Both ranges are inclusive. TRUNC(TYMD / 100) drops the two day digits and MOD 100 keeps
        ' the two month digits, so a TYMD ending in 0723 matches intTuki 7. The LEFT JOIN keeps
        ' customers with no area name, and their CHIKU_NM is ' '. Returns the number of rows
        ' added.
        Return mobjcommDB.pfcSQL_Fill("SELECT K.KYAKU, K.NM, K.ADDR1, K.ADDR2, K.ADDR3, K.TEL, K.TENPO, K.CHIKU_CD, COALESCE(S.NM, ' ') AS CHIKU_NM, K.TYMD, K.UDATE" &
            " FROM KMF K LEFT JOIN SNAME S ON S.KAISYA = K.KAISYA AND S.MAIN = :P6 AND S.SUB = K.CHIKU_CD" &
            " WHERE K.KAISYA = :P1 AND K.TENPO BETWEEN :P2 AND :P3 AND K.CHIKU_CD BETWEEN :P4 AND :P5" &
            " AND MOD(TRUNC(K.TYMD / 100), 100) = :P7 ORDER BY K.KYAKU",
            dtb, mintKaisya, intTenpoF, intTenpoT, intChikuF, intChikuT, C_地区名称, intTuki)
    End Function
End Class
