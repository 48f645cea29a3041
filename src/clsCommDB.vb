Imports System.Data.OracleClient
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 共通処理: 共通設定ファイル (INI\共通設定.xml)、データベース接続、システム日付、メッセージ、
''' ファイル書出し。
''' </summary>
Public Class clsCommDB
    ''' <summary>
    ''' Appended to mstrPATH, so mstrPATH must be set before pfc共通開始 or psb共通終了. For example, with
    ''' mstrPATH "C:\App" the file read and written is "C:\App\INI\共通設定.xml".
    ''' </summary>
    Private Const C_共通設定_File As String = "\INI\共通設定.xml"
    ''' <summary>
    ''' The settings file and the CSV output both use this encoding, so a file written by psb共通終了
    ''' reads back identically in pfc共通開始.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    Public mstrPATH As String
    ''' <summary>
    ''' Opened by pfcDBOpen. pfcSQL_Fill runs every query on this connection, so pfcDBOpen must
    ''' succeed before any query.
    ''' </summary>
    Public mcnnMate As OracleConnection
    ''' <summary>
    ''' Set by pfcGetSysdate from the database clock, not the local clock, as the eight digits year,
    ''' month, day read as one integer.
    ''' </summary>
    Public mintSYSDATE As Integer
    ''' <summary>
    ''' The HH24MISS text read as an integer loses its leading zero, so 09:05:07 becomes 90507.
    ''' </summary>
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String
    Public mintPrintSEQ_999 As Integer

    'ファイル書出し
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    ''' <summary>
    ''' pfcCSV_Write_Main compares this, ignoring case, with the end of the chosen name, so ".csv"
    ''' accepts "DATA.CSV". It must not be Nothing when the dialog returns OK.
    ''' </summary>
    Public mstrCSV_Write_Filter_Chk As String
    ''' <summary>
    ''' Changed only when pfcCSV_Write_Main ends with status 0. pfcCSV_Write_Item writes to this
    ''' path.
    ''' </summary>
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer

    ''' <summary>共通設定ファイルの各要素（XmlSerializer が同名の要素に対応させる）</summary>
    Structure XmlData
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public XmlTotalPage As String
        Public XmlDMType As String
    End Structure
    ''' <summary>
    ''' Holds the settings between pfc共通開始 and psb共通終了. Changes made here reach the file only when
    ''' psb共通終了 writes the whole structure back.
    ''' </summary>
    Public Xml初期設定 As XmlData
    Private serializer As New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Any failure, such as a missing file or malformed XML, returns False and leaves Xml初期設定 as it
    ''' was. pfcDBOpen takes its connection string from here, so check this result first.
    ''' </summary>
    Public Function pfc共通開始() As Boolean
        Try
            Using objStreamReader As New StreamReader(mstrPATH & C_共通設定_File, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(objStreamReader), XmlData)
            End Using
            Return True
        Catch objException As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the whole file with the current values. There is no Try, so write errors reach
    ''' the caller.
    ''' </summary>
    Public Sub psb共通終了()
        Using objStreamWriter As New StreamWriter(mstrPATH & C_共通設定_File, False, Shift_JIS)
            serializer.Serialize(objStreamWriter, Xml初期設定)
        End Using
    End Sub

    ''' <summary>
    ''' Each call replaces mcnnMate with a new connection. If opening fails, mcnnMate holds the
    ''' unopened object and the result is False.
    ''' </summary>
    Public Function pfcDBOpen() As Boolean
        Try
            mcnnMate = New OracleConnection
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            Return True
        Catch objException As Exception
            Return False
        End Try
    End Function

    ''' <summary>SQL を実行して dtb へ行を追加する。値はパラメータ :P1, :P2 … で渡す。</summary>
    Public Function pfcSQL_Fill(ByVal strSQL As String, ByVal dtb As DataTable, ByVal ParamArray objPara() As Object) As Integer
        ' Parameters are named by position: the first extra argument binds :P1, the second :P2,
        ' and so on. Their order in the SQL text does not matter, as clsKmf shows by using :P6
        ' before :P2.
        Using cmd As New OracleCommand(strSQL, mcnnMate)
            For intI As Integer = 0 To objPara.Length - 1
                cmd.Parameters.AddWithValue("P" & (intI + 1), objPara(intI))
            Next
            ' Fill adds rows to dtb without clearing it and returns the number added. Repeated
            ' calls with the same table therefore accumulate rows.
            Return New OracleDataAdapter(cmd).Fill(dtb)
        End Using
    End Function

    'SYSDATE取得（データベースの時計）
    Public Sub pfcGetSysdate()
        Dim dtb As New DataTable
        ' Both values come from one row of one statement, so the date and the time belong to the
        ' same instant.
        pfcSQL_Fill("SELECT TO_CHAR(CURRENT_TIMESTAMP, 'YYYYMMDD') AS SYSD, TO_CHAR(CURRENT_TIMESTAMP, 'HH24MISS') AS SYST FROM DUAL", dtb)
        mintSYSDATE = CInt(dtb.Rows(0)("SYSD"))
        mintSYSDATE_Time = CInt(dtb.Rows(0)("SYST"))
    End Sub

    ''' <summary>メッセージ番号 intFrom～intTo の本文を mstrMsg_1 へ。無い時 False。</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Dim dtb As New DataTable
        ' Cleared first so that a number with no message leaves an empty string.
        mstrMsg_1 = ""
        If pfcSQL_Fill("SELECT MSG FROM MSGMF WHERE MSGNO BETWEEN :P1 AND :P2 ORDER BY MSGNO", dtb, intFrom, intTo) = 0 Then
            Return False
        End If
        For Each row As DataRow In dtb.Rows
            ' Trailing spaces are trimmed from each row, and the rows are joined in MSGNO order
            ' with no separator. For example, "ABC  " and "DEF" give "ABCDEF".
            mstrMsg_1 &= CStr(row("MSG")).TrimEnd
        Next
        Return True
    End Function

    ''' <summary>
    ''' 保存先ファイル指定ダイアログ。mintCSV_Write_Status 0:指定OK 1:キャンセル 2:拡張子エラー。
    ''' </summary>
    Public Function pfcCSV_Write_Main() As Integer
        Using dlgSave As New SaveFileDialog
            dlgSave.Title = mstrCSV_Write_Title
            dlgSave.InitialDirectory = mstrCSV_Write_Path
            dlgSave.FileName = mstrCSV_Write_Name
            dlgSave.Filter = mstrCSV_Write_Filter
            ' Cancel sets status 1 and keeps the previous file name and folder.
            If dlgSave.ShowDialog() <> DialogResult.OK Then
                mintCSV_Write_Status = 1
            ElseIf Not dlgSave.FileName.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                ' A wrong extension also keeps the previous file name, so a later
                ' pfcCSV_Write_Item writes to the earlier file.
                mintCSV_Write_Status = 2
            Else
                mstrCSV_Write_File_Name = dlgSave.FileName
                ' Remembers the folder so that the next dialog opens there.
                mstrCSV_Write_Path = Path.GetDirectoryName(dlgSave.FileName)
                mintCSV_Write_Status = 0
            End If
        End Using
        Return mintCSV_Write_Status
    End Function

    ''' <summary>False: 新しいファイルに strData を書く。True: strData を1行追加する。Shift_JIS。</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            Using objStreamWriter As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                ' With blnAppend False the file is created or overwritten and strData is written
                ' as is, with no line break added. With True, vbCrLf is appended. The usual order
                ' is one False call, then True calls.
                objStreamWriter.Write(If(blnAppend, strData & vbCrLf, strData))
            End Using
            Return True
        Catch objException As Exception
            Return False
        End Try
    End Function
End Class
