Imports System.Data.OracleClient

''' <summary>
''' 顧客範囲画面: 利用者が範囲を入力し、キーで出力を指示する画面。入力項目とグループは、
''' mFrmMT1054 の Shown が渡す画面定義から Load で作る。
''' </summary>
Public Class Frm顧客範囲
    Inherits Form
    ''' <summary>
    ''' The events work as follows. Out carries the key number from subKey_Press. Lost carries the
    ''' Tag (1 to 30) of a field that passed its check. Rbn1Chg carries the group number when a
    ''' radio button in a visible group becomes checked. ShownGo is raised after the first focus.
    ''' </summary>
    Public Event Frm顧客範囲_Out(ByVal e As Integer)
    Public Event Frm顧客範囲_Lost(ByVal e As Integer)
    Public Event Frm顧客範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frm顧客範囲_ShownGo()

    Public mstr画面定義_File As String
    Public gudtCommandData() As CommandData
    Public gudtチェックボックス項目Data() As ボックス項目Data
    Public gudtラジオボックス項目Data() As ボックス項目Data
    Public gudt項目Data() As 項目Data
    ''' <summary>
    ''' Fkey uses index 1 to 24, the same numbering as the CntFP keys. subKey_Press ignores a key
    ''' whose entry is False, and subFkey_Function copies the flags to the key bar.
    ''' </summary>
    Public Fkey(24) As Boolean
    ''' <summary>
    ''' Set by sub中止. While it is True, subTxt_Chk treats every field as valid.
    ''' </summary>
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    ''' <summary>
    ''' This field shadows the module's glngIni担当者, which is why Load reads the module value by
    ''' qualified name. sub担当者変更 changes only this field.
    ''' </summary>
    Public glngIni担当者 As Long
    Public mcnnMate As OracleConnection
    ''' <summary>
    ''' This field shadows the module's gobjCommDB inside this class. subMsg_Disp uses this field,
    ''' so it must be assigned before any message is shown.
    ''' </summary>
    Public gobjCommDB As clsCommDB

    Public CntHP As New CntHP
    Public CntFP As New CntFP
    Public chk1_1 As New CheckBox
    Public chk1_2 As New CheckBox
    Public rbn1_1 As New RadioButton
    Public rbn1_2 As New RadioButton
    Public rbn1_3 As New RadioButton
    Public rbn1_4 As New RadioButton
    Public rbn1_5 As New RadioButton
    Public txt店舗From As New NnsTextBox.NnsTextBox
    Public txt店舗To As New NnsTextBox.NnsTextBox
    Public txt年月From As New NnsTextBox.NnsTextBox
    Public txt年月To As New NnsTextBox.NnsTextBox
    Public txt日付From As New NnsTextBox.NnsTextBox
    Public txt日付To As New NnsTextBox.NnsTextBox
    Public txt分類From As New NnsTextBox.NnsTextBox
    Public txt分類To As New NnsTextBox.NnsTextBox
    Public txt部門From As New NnsTextBox.NnsTextBox
    Public txt部門To As New NnsTextBox.NnsTextBox
    Public txt商品From As New NnsTextBox.NnsTextBox
    Public txt商品To As New NnsTextBox.NnsTextBox
    Public txt得意先From As New NnsTextBox.NnsTextBox
    Public txt得意先To As New NnsTextBox.NnsTextBox
    Public txt誕生基準日From As New NnsTextBox.NnsTextBox
    Public txt誕生基準日To As New NnsTextBox.NnsTextBox
    Public txt年齢From As New NnsTextBox.NnsTextBox
    Public txt年齢To As New NnsTextBox.NnsTextBox
    Public txt生年月日From As New NnsTextBox.NnsTextBox
    Public txt生年月日To As New NnsTextBox.NnsTextBox
    Public txt地区From As New NnsTextBox.NnsTextBox
    Public txt地区To As New NnsTextBox.NnsTextBox
    Public txtランクFrom As New NnsTextBox.NnsTextBox
    Public txtランクTo As New NnsTextBox.NnsTextBox
    Public txt郵便From As New NnsTextBox.NnsTextBox
    Public txt郵便To As New NnsTextBox.NnsTextBox
    Public txt順位From As New NnsTextBox.NnsTextBox
    Public txt順位To As New NnsTextBox.NnsTextBox
    Public txt金額From As New NnsTextBox.NnsTextBox
    Public txt金額To As New NnsTextBox.NnsTextBox

    Private Const C_F中止 As Integer = 3
    Private Const C_F担当 As Integer = 13
    Private Const C_MSG範囲外 As Integer = 11
    Private Const C_MSG大小 As Integer = 12
    Private Const C_MSG担当者 As Integer = 13

    ''' <summary>
    ''' Element 0 is Nothing, so the index equals the item number 1 to 15. The Tags are 2n - 1 and
    ''' 2n, and (Tag + 1) \ 2 maps back: Tags 5 and 6 both give 3.
    ''' </summary>
    Private mtxtFrom() As NnsTextBox.NnsTextBox        '項目 1～15 の From
    Private mtxtTo() As NnsTextBox.NnsTextBox          '項目 1～15 の To
    Private mtxtFirst As NnsTextBox.NnsTextBox         '最初の入力項目
    ''' <summary>
    ''' While this is set, leaving any other field skips that field's check.
    ''' </summary>
    Private mtxtErr As NnsTextBox.NnsTextBox           '入力エラー中の項目

    Public Sub New()
        ' Field initializers have already run, so CntFP exists here. The global now points at this
        ' form's key bar.
        gcntFP = CntFP
        Font = fncFont(10)
        ClientSize = New Size(1000, 700)
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        CntHP.Dock = DockStyle.Top
        CntFP.Dock = DockStyle.Bottom
        Controls.Add(CntHP)
        Controls.Add(CntFP)
        ' The arrays can be built here because the text boxes are created by field initializers.
        ' Load depends on them.
        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt分類From, txt部門From, txt商品From, txt得意先From,
                    txt誕生基準日From, txt年齢From, txt生年月日From, txt地区From, txtランクFrom, txt郵便From, txt順位From, txt金額From}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt分類To, txt部門To, txt商品To, txt得意先To,
                  txt誕生基準日To, txt年齢To, txt生年月日To, txt地区To, txtランクTo, txt郵便To, txt順位To, txt金額To}
        ' Clicking a key label follows the same path as pressing the F key.
        AddHandler CntFP.FP_Click, AddressOf subKey_Press
    End Sub

    ''' <summary>日本語の読める字体（MS UI Gothic が無ければ IPAGothic）。</summary>
    Friend Shared Function fncFont(ByVal sngSize As Single, Optional ByVal style As FontStyle = FontStyle.Regular) As Font
        ' Every call scans the installed families and returns a new Font.
        Dim strName As String = If(FontFamily.Families.Any(Function(f) f.Name = "MS UI Gothic"), "MS UI Gothic", "IPAGothic")
        Return New Font(strName, sngSize, style)
    End Function

#Region "画面作成"
    Private Sub Frm顧客範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim lstTab As New List(Of Control)
        glngIni担当者 = ModMT1054_Main.glngIni担当者

        '入力項目 1～15（From = 2n-1、To = 2n）
        For intI As Integer = 1 To 15
            Dim udt As 項目Data = gudt項目Data(intI)
            For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intI), mtxtTo(intI)}
                txt.NnsMaxByte = udt.mintNnsMaxByte
                ' The width grows with the byte limit: MaxByte 5 gives 5 * 10 + 14 = 64 pixels.
                ' The To box starts 30 pixels after the From box, which leaves room for the ～
                ' label.
                txt.Size = New Size(udt.mintNnsMaxByte * 10 + 14, 24)
                txt.TextAlign = HorizontalAlignment.Right
                txt.Visible = False
                Controls.Add(txt)
                AddHandler txt.Enter, AddressOf subTxt_Enter
                AddHandler txt.Leave, AddressOf subTxt_Leave
            Next
            mtxtFrom(intI).Tag = intI * 2 - 1
            mtxtTo(intI).Tag = intI * 2
            mtxtFrom(intI).Location = New Point(udt.mintPosX, udt.mintPosY)
            mtxtTo(intI).Location = New Point(mtxtFrom(intI).Right + 30, udt.mintPosY)
            ' Items without flag 1 still get boxes, handlers and initial values, but stay hidden
            ' and out of the tab list. The caption ends 5 pixels before the From box.
            If udt.mintFlag = 1 Then
                Controls.Add(New Label With {.Text = udt.mstrName.Trim, .TextAlign = ContentAlignment.MiddleRight,
                                             .Bounds = New Rectangle(udt.mintPosX - 175, udt.mintPosY, 170, 24)})
                mtxtFrom(intI).Visible = True
                lstTab.Add(mtxtFrom(intI))
                If udt.mintToTxtFlag = 1 Then
                    Controls.Add(New Label With {.Text = "～", .TextAlign = ContentAlignment.MiddleCenter,
                                                 .Bounds = New Rectangle(mtxtFrom(intI).Right, udt.mintPosY, 30, 24)})
                    mtxtTo(intI).Visible = True
                    lstTab.Add(mtxtTo(intI))
                End If
            End If
        Next
        ' Runs after every box exists and before focus is chosen, so fixed store boxes are already
        ' disabled when mtxtFirst is picked.
        sub初期値_Set()

        'チェックボックス・ラジオボタンのグループ
        For intG As Integer = 1 To 2
            ' Every group box joins the tab order, including hidden ones. The buttons inside
            ' follow the group.
            lstTab.Add(fncGroup_Make(gudtチェックボックス項目Data(intG), intG, False))
        Next
        For intG As Integer = 1 To 3
            lstTab.Add(fncGroup_Make(gudtラジオボックス項目Data(intG), intG, True))
        Next

        'タブ順は画面の上から
        lstTab = lstTab.OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left).ToList
        ' After sorting by Top and then Left, a From box comes before its To box on the same row.
        For intI As Integer = 0 To lstTab.Count - 1
            lstTab(intI).TabIndex = intI
        Next
        ' Only visible boxes are in lstTab, and disabled ones are skipped. With none left the
        ' result is Nothing, which the ?. calls tolerate.
        mtxtFirst = lstTab.OfType(Of NnsTextBox.NnsTextBox).FirstOrDefault(Function(t) t.Enabled)
        ' The header and key bar stay out of the Tab cycle.
        CntHP.TabStop = False
        CntFP.TabStop = False
    End Sub

    ''' <summary>グループ intG の枠と、フラグのある選択肢（グループ1の初めは chk1_n・rbn1_n）。</summary>
    Private Function fncGroup_Make(ByVal udt As ボックス項目Data, ByVal intG As Integer, ByVal blnRadio As Boolean) As GroupBox
        Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm.Trim, .Visible = udt.mintFlag = 1,
                                      .Bounds = New Rectangle(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)}
        Controls.Add(gbx)
        ' Group 1 reuses the public chk1_n and rbn1_n so other code can read their state. Other
        ' groups, and the sixth radio item, get new controls reachable only through gbx.Controls.
        ' For example, radio group 2, item 1 gets a new RadioButton.
        Dim rbn1() As RadioButton = {Nothing, rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5}
        Dim chk1() As CheckBox = {Nothing, chk1_1, chk1_2}
        For intK As Integer = 1 To 6
            ' The order is Flag, X, Y, name, Chk. Positions are relative to the group box.
            Dim objItem() As Object = fncBox_Item(udt, intK)     'Flag, X, Y, 名称, Chk
            Dim btn As ButtonBase
            If blnRadio Then
                btn = If(intG = 1 AndAlso intK <= 5, rbn1(intK), New RadioButton)
            Else
                btn = If(intG = 1 AndAlso intK <= 2, chk1(intK), New CheckBox)
            End If
            btn.Text = CStr(objItem(3)).Trim
            btn.Location = New Point(CInt(objItem(1)), CInt(objItem(2)))
            btn.AutoSize = True
            ' All six items are created, but only flagged ones are shown.
            btn.Visible = CBool(objItem(0))
            gbx.Controls.Add(btn)
            If blnRadio Then
                Dim rbn As RadioButton = CType(btn, RadioButton)
                ' The handler is attached only for visible groups, and before Checked is set. A
                ' preset checked item therefore raises Rbn1Chg during Load.
                If udt.mintFlag = 1 Then
                    ' Reacting only to Checked = True gives one event per change, not one for the
                    ' unchecked button as well.
                    AddHandler rbn.CheckedChanged, Sub()
                                                       If rbn.Checked Then RaiseEvent Frm顧客範囲_Rbn1Chg(intG)
                                                   End Sub
                End If
                ' Radio buttons in one group box exclude each other, so if several items preset
                ' Chk, the last one set stays checked.
                rbn.Checked = CBool(objItem(4))
            Else
                CType(btn, CheckBox).Checked = CBool(objItem(4))
            End If
        Next
        Return gbx
    End Function

    Private Function fncBox_Item(ByVal udt As ボックス項目Data, ByVal intK As Integer) As Object()
        With udt
            Select Case intK
                Case 1 : Return {.mblnchkNm1Flag, .mintchkNm1_X, .mintchkNm1_Y, .mstrchkNm1, .mblnchkNm1_Chk}
                Case 2 : Return {.mblnchkNm2Flag, .mintchkNm2_X, .mintchkNm2_Y, .mstrchkNm2, .mblnchkNm2_Chk}
                Case 3 : Return {.mblnchkNm3Flag, .mintchkNm3_X, .mintchkNm3_Y, .mstrchkNm3, .mblnchkNm3_Chk}
                Case 4 : Return {.mblnchkNm4Flag, .mintchkNm4_X, .mintchkNm4_Y, .mstrchkNm4, .mblnchkNm4_Chk}
                Case 5 : Return {.mblnchkNm5Flag, .mintchkNm5_X, .mintchkNm5_Y, .mstrchkNm5, .mblnchkNm5_Chk}
                ' Covers 6 and any other number.
                Case Else : Return {.mblnchkNm6Flag, .mintchkNm6_X, .mintchkNm6_Y, .mstrchkNm6, .mblnchkNm6_Chk}
            End Select
        End With
    End Function

    ''' <summary>各項目に初期値。処理店舗が決まっている時は、店舗にその店舗を入れて入力不可。</summary>
    Private Sub sub初期値_Set()
        For intI As Integer = 1 To 15
            ' Unset Long values show as "0".
            mtxtFrom(intI).Text = CStr(gudt項目Data(intI).mlngInitFrom)
            mtxtTo(intI).Text = CStr(gudt項目Data(intI).mlngInitTo)
        Next
        ' The store boxes are overwritten and disabled. They cannot take focus, so no Leave check
        ' ever runs on them.
        If gintIni処理店舗 <> 99999 Then
            txt店舗From.Text = CStr(gintIni処理店舗)
            txt店舗To.Text = CStr(gintIni処理店舗)
            txt店舗From.Enabled = False
            txt店舗To.Enabled = False
        End If
    End Sub

    Private Sub Frm顧客範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Focus is set here because the form is only visible at Shown. ShownGo follows, so
        ' handlers see the first field already focused.
        mtxtFirst?.Focus()
        RaiseEvent Frm顧客範囲_ShownGo()
    End Sub
#End Region

#Region "キー"
    ''' <summary>Fキーの活性を下部キーに反映する。</summary>
    Public Sub subFkey_Function()
        ' Mode 1 also reapplies names and colours from CntFP's arrays.
        For intI As Integer = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' ProcessCmdKey sees keys before the focused box does. Only F1 to F12 with no modifier or
        ' with Shift alone are taken. Alt+F4 still reaches the base and closes the form. Once a
        ' key is taken, True is returned even if that key is disabled.
        Dim keyCode As Keys = keyData And Keys.KeyCode
        If keyCode >= Keys.F1 AndAlso keyCode <= Keys.F12 AndAlso (keyData And Keys.Modifiers And Not Keys.Shift) = 0 Then
            subKey_Press(keyData)
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>F1～F12 はキー 1～12、Shift+F1～F12 は 13～24。中止・担当者はこの画面で処理する。</summary>
    Public Sub subKey_Press(ByVal keyData As Keys)
        ' F1 to F12 are consecutive Keys values. Shift+F3 gives 3 + 12 = 15.
        Dim intKey As Integer = (keyData And Keys.KeyCode) - Keys.F1 + 1
        If (keyData And Keys.Shift) = Keys.Shift Then intKey += 12
        ' A disabled key does nothing, whether it is pressed or clicked.
        If Not Fkey(intKey) Then Exit Sub
        Select Case intKey
            Case C_F中止
                sub中止()
            Case C_F担当
                sub担当者変更()
            Case Else
                RaiseEvent Frm顧客範囲_Out(intKey)
                ' ActiveControl may be Nothing, hence ?.
                If Visible Then ActiveControl?.Focus()      '出力の画面が閉じた後もキーを受ける
        End Select
    End Sub

    Private Sub sub中止()
        ' Restores the initial values, including the fixed store, and clears any pending error.
        sub初期値_Set()
        mblnERR_On = False
        mtxtErr = Nothing
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        '次のフォーカス移動時のチェックはしない
        mblnChk_Cancel = True
        ' Moving focus fires Leave on the current box. The queued check then sees mblnChk_Cancel
        ' and passes.
        mtxtFirst?.Focus()
    End Sub

    Private Sub sub担当者変更()
        Dim lngTanto As Long
        ' The default is the current code padded to five digits, so 42 becomes "00042". Cancel and
        ' an empty entry both return "" and change nothing.
        Dim strTanto As String = InputBox("担当者コードを入力してください。", gstrName, Format(glngIni担当者, "00000"))
        If strTanto = "" Then Exit Sub
        ' The company is set on the shared object before the code is checked.
        gobjTanto.mintKaisya = gintIni会社
        ' OrElse calls fnc担当者_Chk only with a parsed number. Non-numeric or rejected input shows
        ' the message and keeps the old code.
        If Not Long.TryParse(strTanto, lngTanto) OrElse Not gobjTanto.fnc担当者_Chk(lngTanto) Then
            subMsg_Disp(C_MSG担当者)
            Exit Sub
        End If
        glngIni担当者 = lngTanto
        ' Header slot 8 shows the new code, padded the same way.
        CntHP.mcntHP_NAME(8) = Format(lngTanto, "00000")
        CntHP.mcntHP_Disp()
    End Sub

    Private Sub subMsg_Disp(ByVal intMsg As Integer)
        ' If FncGET_MSG returns False, the message line is redrawn with the old text.
        If gobjCommDB.FncGET_MSG(intMsg, intMsg) Then CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        CntFP.cntsubFP_Disp(5)
    End Sub
#End Region

#Region "入力チェック"
    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        ' Shows the item's mstrMemo1 as guidance. For Tag 4, (4 + 1) \ 2 = 2.
        CntFP.mcntFPstrMsg = gudt項目Data((CInt(CType(sender, Control).Tag) + 1) \ 2).mstrMemo1.Trim
        CntFP.cntsubFP_Disp(5)
    End Sub

    ''' <summary>フォーカスの移動が済んでからチェックする（チェック中のフォーカス戻しが効くように）。</summary>
    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' BeginInvoke queues the check behind the focus change, and sender becomes the txt
        ' argument.
        BeginInvoke(New Action(Of NnsTextBox.NnsTextBox)(AddressOf subTxt_Chk), sender)
    End Sub

    Private Sub subTxt_Chk(ByVal txt As NnsTextBox.NnsTextBox)
        'エラー中は、その項目以外のチェックをしない
        If Not Visible OrElse (mtxtErr IsNot Nothing AndAlso mtxtErr IsNot txt) Then Exit Sub
        ' Hidden forms ignore queued checks. A failing box keeps focus, and the other boxes are
        ' not checked until it passes.
        Dim intMsg As Integer = If(mblnChk_Cancel, 0, fnc入力Chk(txt))
        If intMsg <> 0 Then
            mblnERR_On = True
            mtxtErr = txt
            txt.Focus()
            subMsg_Disp(intMsg)
            Exit Sub
        End If
        mblnERR_On = False
        mtxtErr = Nothing
        ' The event passes the Tag, not the item number.
        RaiseEvent Frm顧客範囲_Lost(CInt(txt.Tag))
    End Sub

    ''' <summary>0: 正常、それ以外はメッセージ番号（範囲外、開始が終了より大きい）。</summary>
    Private Function fnc入力Chk(ByVal txt As NnsTextBox.NnsTextBox) As Integer
        Dim intI As Integer = (CInt(txt.Tag) + 1) \ 2
        Dim lngVal, lngFrom, lngTo As Long
        With gudt項目Data(intI)
            ' The initial values double as the allowed range. With InitFrom 1 and InitTo 999, "0"
            ' and "" both give 11 and "12" passes.
            If Not Long.TryParse(txt.Text, lngVal) OrElse lngVal < .mlngInitFrom OrElse lngVal > .mlngInitTo Then
                Return C_MSG範囲外
            End If
            ' This check applies only when the To box is shown. It reads both boxes, whichever one
            ' was left: From 50 and To 10 give 12.
            If .mintToTxtFlag = 1 AndAlso Long.TryParse(mtxtFrom(intI).Text, lngFrom) AndAlso
               Long.TryParse(mtxtTo(intI).Text, lngTo) AndAlso lngFrom > lngTo Then
                Return C_MSG大小
            End If
        End With
        Return 0
    End Function
#End Region
End Class
