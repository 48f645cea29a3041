Imports System.Data.OracleClient
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as its Sub Main does, on a UI thread of its own, with the database, the INI
''' folder and the module's objects laid anew; answers the message boxes and file dialogs it shows.
''' </summary>
Public Module TestHost
    Public ReadOnly gstrAppDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
    Public ReadOnly gstr画面定義 As String = gstrAppDir & "/INI/MT1054_お誕生日リスト.xml"
    Public ReadOnly gstr共通設定 As String = gstrAppDir & "/INI/共通設定.xml"
    Public ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>Texts of the message boxes shown in the last run, in order.</summary>
    Public gMessages As New List(Of String)
    ''' <summary>What to answer the next file dialog: a path to save to, or Nothing to cancel.</summary>
    Public gFileAnswers As New Queue(Of String)
    ''' <summary>What to do with another form of the program (by type name) once it is shown, before it is closed.</summary>
    Public gFormAnswers As New Dictionary(Of String, Action(Of Form))
    ''' <summary>What to answer the next input box (InputBox): the text, or Nothing to cancel.</summary>
    Public gInputAnswers As New Queue(Of String)

    ''' <summary>Schema and shipped rows, then the tests' own customers, sales and staff, then strMore.</summary>
    Public Sub subDB_Reset(Optional ByVal strMore As String = "")
        Dim objCommDB As New clsCommDB With {.mstrPATH = gstrAppDir}
        Assert.True(objCommDB.pfc共通開始())
        Assert.True(objCommDB.pfcDBOpen())
        Dim strSQL As String = File.ReadAllText(gstrAppDir & "/MT1054.sql") & File.ReadAllText(gstrAppDir & "/data.sql")
        strSQL &= strMore
        Using cmd As New OracleCommand(strSQL, objCommDB.mcnnMate)
            cmd.ExecuteNonQuery()
        End Using
        objCommDB.mcnnMate.Close()
    End Sub

    ''' <summary>An empty printer spool folder strName beside the tests, named by AR_SPOOL.</summary>
    Public Function fncSpool_Reset(ByVal strName As String) As String
        Dim strSpool As String = Path.Combine(gstrAppDir, strName)
        If Directory.Exists(strSpool) Then Directory.Delete(strSpool, True)
        Environment.SetEnvironmentVariable("AR_SPOOL", strSpool)
        Return strSpool
    End Function

    ''' <summary>The shipped common settings back, and no screen-definition file.</summary>
    Public Sub subINI_Reset()
        File.Copy(gstrAppDir & "/共通設定.orig.xml", gstr共通設定, True)
        File.Delete(gstr画面定義)
    End Sub

    ''' <summary>The module's objects and shared data as a fresh process has them.</summary>
    Private Sub subModule_Reset()
        gobjCommDB = New clsCommDB : gobjTenpo = New clsTenpo : gobjBunri = New clsBunri
        gobjBumon = New clsBumon : gobjTanto = New clsTanto : gobjSyohn = New clsSyohn
        gobjKmf = New clsKmf : gobjZipmf = New clsZipmf : gobjSname = New clsSname
        gobjSystm = New clsSystm : gobjDM_Print = New clsDM_Print
        gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細 : gFrm集計合計 = New Frm集計合計
        gFrm顧客範囲 = New Frm顧客範囲
        gdtbMain = New DataTable : gdtbSname = New DataTable : mcnnMate = New OracleConnection
        ReDim gudt項目Data(15) : ReDim gudtCommandData(5) : ReDim gudtチェックボックス項目Data(2)
        ReDim gudtラジオボックス項目Data(3) : ReDim gudt帳票ヘッダー項目Data(4)
        gintRbnFlag1 = 0 : gstrPrinterNm = ""
    End Sub

    ''' <summary>
    ''' Runs the program (New mFrmMT1054 under Application.Run, as Sub Main does). Once the range
    ''' screen is shown, act runs on it; then F1 ends the program unless act ended it. onLoad, when
    ''' given, runs right after the shell form's own Load.
    ''' </summary>
    Public Sub RunProgram(ByVal act As Action(Of Frm顧客範囲), Optional ByVal onLoad As Action = Nothing)
        Dim objError As Exception = Nothing
        gMessages.Clear()
        Dim thrUI As New Thread(
            Sub()
                Try
                    subModule_Reset()
                    Dim frmShell As New mFrmMT1054
                    If onLoad IsNot Nothing Then AddHandler frmShell.Load, Sub() onLoad()
                    Dim frm As Frm顧客範囲 = gFrm顧客範囲
                    AddHandler frm.Frm顧客範囲_ShownGo,
                        Sub() frm.BeginInvoke(New MethodInvoker(
                            Sub()
                                Try
                                    act(frm)
                                Catch ex As Exception
                                    objError = ex
                                End Try
                                If frm.Visible Then subPress(frm, 1)
                            End Sub))
                    Dim tmrDialog As New System.Windows.Forms.Timer With {.Interval = 100}
                    AddHandler tmrDialog.Tick, AddressOf subDialog_Answer
                    tmrDialog.Start()
                    Application.Run(frmShell)
                    tmrDialog.Stop()
                    ' Mono's finalizer of an undisposed dialog lays out its owner: dispose the dialogs
                    ' the range screen still owns, and let the others' finalizers run, while the
                    ' owner and its font are still alive.
                    For Each frmOwned As Form In frm.OwnedForms : frmOwned.Dispose() : Next
                    GC.Collect() : GC.WaitForPendingFinalizers()
                    GC.KeepAlive(frm)
                Catch ex As Exception
                    If objError Is Nothing Then objError = ex
                End Try
            End Sub)
        thrUI.SetApartmentState(ApartmentState.STA)
        thrUI.Start()
        Dim blnEnded As Boolean = thrUI.Join(120000)
        gFormAnswers.Clear() : gFileAnswers.Clear() : gInputAnswers.Clear()
        Assert.True(blnEnded, "the program did not end")
        If objError IsNot Nothing Then Throw New Exception("in the program: " & objError.Message, objError)
    End Sub

    ''' <summary>Presses function key intKey (13..24 are Shift+F1..F12) on the range screen.</summary>
    Public Sub subPress(ByVal frm As Frm顧客範囲, ByVal intKey As Integer)
        Dim keyF As Keys = CType(Keys.F1 + (intKey - 1) Mod 12, Keys)
        If intKey > 12 Then keyF = keyF Or Keys.Shift
        frm.subKey_Press(keyF)
    End Sub

    ''' <summary>Types strText into a box and leaves it, as the user's Tab does.</summary>
    Public Sub subInput(ByVal frm As Frm顧客範囲, ByVal txt As Control, ByVal strText As String)
        txt.Focus()
        txt.Text = strText
        frm.SelectNextControl(txt, True, True, True, True)
        Application.DoEvents()
    End Sub

    ''' <summary>Answers an open message box (OK), input box (gInputAnswers), file dialog (gFileAnswers) or other form (gFormAnswers).</summary>
    Private Sub subDialog_Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            Select Case frm.GetType.Name
                Case "MessageBoxForm"
                    gMessages.Add(CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                    frm.DialogResult = DialogResult.OK
                Case "Form"
                    Dim strText As String = If(gInputAnswers.Count > 0, gInputAnswers.Dequeue, Nothing)
                    If strText IsNot Nothing Then frm.Controls.OfType(Of TextBox).First.Text = strText
                    frm.DialogResult = If(strText Is Nothing, DialogResult.Cancel, DialogResult.OK)
                Case "DialogForm"
                    Dim dlg As Object = frm.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(frm)
                    Dim strAnswer As String = If(gFileAnswers.Count > 0, gFileAnswers.Dequeue, Nothing)
                    Dim fldFD As Func(Of String, Object) = Function(n) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                    If strAnswer Is Nothing Then
                        CType(fldFD("cancelButton"), Button).PerformClick()
                    Else
                        CType(fldFD("fileNameComboBox"), ComboBox).Text = strAnswer
                        CType(fldFD("openSaveButton"), Button).PerformClick()
                    End If
                Case Else
                    Dim act As Action(Of Form) = Nothing
                    If frm.Visible AndAlso gFormAnswers.TryGetValue(frm.GetType.Name, act) Then
                        act(frm)
                        frm.Close()
                    End If
            End Select
        Next
    End Sub
End Module
