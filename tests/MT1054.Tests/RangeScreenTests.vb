''' <summary>The range screen through the shell form's handlers.</summary>
Public Class RangeScreenTests
    Private Const C_MSG入力エラー As String = "入力エラーがあります。入力内容を確認してください。"

    Public Sub New()
        subDB_Reset()
        subINI_Reset()
    End Sub

    ''' <summary>
    ''' Rewrites a file in place, reading and writing Shift_JIS so the Japanese text survives; text
    ''' that is not found leaves the content as it was.
    ''' </summary>
    Private Shared Sub subFile_Replace(ByVal strFile As String, ByVal strOld As String, ByVal strNew As String)
        File.WriteAllText(strFile, File.ReadAllText(strFile, Shift_JIS).Replace(strOld, strNew), Shift_JIS)
    End Sub

    <Fact>
    Public Sub Screen_BuiltFromDefaultDefinitions()
        Dim strSeen As String = Nothing
        RunProgram(Sub(frm) strSeen = String.Join("|", frm.txt店舗From.Visible, frm.txt店舗From.Text, frm.txt店舗To.Text,
            frm.txtランクTo.Visible, frm.txt年月From.Visible, frm.txt順位From.TabIndex > frm.txt金額From.TabIndex,
            frm.rbn1_1.Checked, frm.rbn1_1.Parent.Visible, frm.chk1_1.Checked, frm.chk1_2.Checked, frm.chk1_1.Parent.Visible,
            frm.ActiveControl Is frm.txt店舗From, frm.CntFP.mcntFPstrMsg, frm.CntHP.mcntHP_NAME(8)))

        ' Store From is visible with 0 to 99999, ランクTo and 年月From are hidden, and 順位 comes after
        ' 金額 in tab order. rbn1_1 is checked in a visible group, both boxes are checked in a
        ' hidden group, focus is on store From, and the guide message and header slot 8 (00001)
        ' follow.
        Assert.Equal("True|0|99999|False|False|True|True|True|True|True|False|True|店舗を設定してください。　０－９９９９９|00001", strSeen)
        Assert.Equal(1, gintRbnFlag1)
    End Sub

    <Fact>
    Public Sub BirthMonth_OutsideOneToTwelve_KeepsFocus()
        Dim lst As New List(Of Boolean)
        RunProgram(Sub(frm)
                       ' 13 is outside 1 to 12, so leaving the box keeps focus there; after 3, Tab
                       ' moves on to 地区From.
                       subInput(frm, frm.txtランクFrom, "13")
                       lst.Add(frm.ActiveControl Is frm.txtランクFrom)
                       subInput(frm, frm.txtランクFrom, "3")
                       lst.Add(frm.ActiveControl Is frm.txt地区From)
                   End Sub)
        Assert.Equal({True, True}, lst)
    End Sub

    <Fact>
    Public Sub Input_RangeAndOrderErrors_KeepFocusAndRefuseOutput()
        Dim lst As New List(Of String)
        RunProgram(Sub(frm)
                       ' 100000 has six digits, above 99999.
                       subInput(frm, frm.txt店舗From, "100000")
                       lst.Add(frm.CntFP.mcntFPstrMsg & (frm.ActiveControl Is frm.txt店舗From))
                       subInput(frm, frm.txt店舗From, "5")
                       ' From 5 over To 3 is reported on the To box and sets mblnERR_On, which
                       ' then makes F5 refuse with the input-error message.
                       subInput(frm, frm.txt店舗To, "3")
                       lst.Add(frm.CntFP.mcntFPstrMsg & frm.mblnERR_On & (frm.ActiveControl Is frm.txt店舗To))
                       subPress(frm, 5)
                       lst.Add(frm.CntFP.mcntFPstrMsg)
                   End Sub)
        Assert.Equal({"入力値が範囲外です。True", "開始が終了より大きくなっています。TrueTrue", C_MSG入力エラー}, lst)
    End Sub

    <Fact>
    Public Sub Output_NeitherCustomerStoreBoxChecked_Refused()
        Dim strMsg As String = Nothing
        RunProgram(Sub(frm)
                       subInput(frm, frm.txtランクFrom, "3")
                       ' With both boxes off, F5 is refused and nothing is extracted, so gdtbMain
                       ' stays empty.
                       frm.chk1_1.Checked = False
                       frm.chk1_2.Checked = False
                       subPress(frm, 5)
                       strMsg = frm.CntFP.mcntFPstrMsg
                   End Sub)
        Assert.Equal(C_MSG入力エラー, strMsg)
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub

    <Fact>
    Public Sub SortChoice_ReachesRbnFlag()
        ' Clicking the third option button reaches the shell as flag 3.
        RunProgram(Sub(frm) frm.rbn1_3.PerformClick())
        Assert.Equal(3, gintRbnFlag1)
    End Sub

    <Fact>
    Public Sub Cancel_PutsInitialValuesBackAndSkipsTheNextCheck()
        Dim lst As New List(Of Object)
        RunProgram(Sub(frm)
                       subInput(frm, frm.txt店舗From, "5")
                       subInput(frm, frm.txt店舗To, "3")
                       ' Key 3 is F3; DoEvents lets the posted focus changes run before the boxes
                       ' are read.
                       subPress(frm, 3)
                       Application.DoEvents()
                       lst.AddRange({frm.txt店舗From.Text, frm.txt店舗To.Text, frm.mblnERR_On, frm.ActiveControl Is frm.txt店舗From})
                       frm.txtランクFrom.Focus()
                       Application.DoEvents()
                       ' Set directly, not through subInput, so 13 is still in the box when F3
                       ' comes. Cancel skips the month check that leaving would run, restores 0,
                       ' returns focus to store From and clears mblnChk_Cancel.
                       frm.txtランクFrom.Text = "13"
                       subPress(frm, 3)
                       Application.DoEvents()
                       lst.AddRange({frm.txtランクFrom.Text, frm.ActiveControl Is frm.txt店舗From, frm.mblnChk_Cancel})
                   End Sub)
        Assert.Equal(New Object() {"0", "99999", False, True, "0", True, False}, lst.ToArray)
    End Sub

    <Fact>
    Public Sub Staff_ShiftF1_CheckedInMaster_SavedByF1_ShownAtNextStart()
        Dim lst As New List(Of String)
        ' One answer per Shift+F1 (key 13): 999 is not in the staff master, so the header keeps
        ' 00001; 123 is accepted and shown as 00123.
        gInputAnswers.Enqueue("999")
        gInputAnswers.Enqueue("123")
        RunProgram(Sub(frm)
                       subPress(frm, 13)
                       lst.Add(frm.CntFP.mcntFPstrMsg & frm.CntHP.mcntHP_NAME(8))
                       subPress(frm, 13)
                       lst.Add(frm.CntHP.mcntHP_NAME(8) & "/" & frm.glngIni担当者)
                   End Sub)
        ' A new run shows 00123, read from the common settings that the ending F1 saved.
        RunProgram(Sub(frm) lst.Add(frm.CntHP.mcntHP_NAME(8)))

        Assert.Equal({"担当者マスタに登録されていません。00001", "00123/123", "00123"}, lst)
        Assert.Contains("<Xml担当者>00123</Xml担当者>", File.ReadAllText(gstr共通設定, Shift_JIS))
    End Sub

    <Fact>
    Public Sub FixedStore_StoreBoxesHoldIt_InputStartsAtBirthMonth()
        ' Replaces the shipped store 99999 in the common settings with 2 before the run reads it.
        subFile_Replace(gstr共通設定, "<Xml処理店舗>99999<", "<Xml処理店舗>2<")
        Dim strSeen As String = Nothing
        RunProgram(Sub(frm) strSeen = String.Join("|", frm.txt店舗From.Text, frm.txt店舗To.Text, frm.txt店舗From.Enabled,
                                                  frm.txt店舗To.Enabled, frm.ActiveControl Is frm.txtランクFrom))
        Assert.Equal("2|2|False|False|True", strSeen)
        ' Entry 1's mintToTxtFlag is 0 when the store is fixed.
        Assert.Equal(0, gudt項目Data(1).mintToTxtFlag)
    End Sub

    <Fact>
    Public Sub CommandLine_FirstArgumentPicksPeriodOption()
        ' A first run writes the default definition, which the next line then edits.
        RunProgram(Sub(frm) Return)
        ' Flips the 0 after 使用禁止 in the 期間指定 entry to 1; the lookup below expects the group to be
        ' there after that.
        subFile_Replace(gstr画面定義, "使用禁止,0,期間指定", "使用禁止,1,期間指定")
        Dim lst As New List(Of String)
        For Each strArg As String In {"3", "x"}
            RunProgram(Sub(frm) lst.Add(frm.Controls.OfType(Of GroupBox).First(Function(g) g.Text = "期間指定") _
                                          .Controls.OfType(Of RadioButton).Single(Function(r) r.Checked).Text),
                       Sub() gudtCommandData(1).mstrConnand = strArg)
        Next
        Assert.Equal({"月　次", "期間指定"}, lst)
    End Sub
End Class
