''' <summary>
''' ヘッダー部: mcntHP_NAME 0 タイトル、1 プログラム名、2 版、3～8 店舗・端末・担当者の見出しと値、
''' 9・10 予備、11 プリンター名。
''' </summary>
Public Class CntHP
    Inherits UserControl
    ''' <summary>
    ''' Callers fill these slots and then call mcntHP_Disp. Setting the array alone never changes
    ''' the labels, and a Nothing slot shows as an empty label.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlblName(11) As Label
    ''' <summary>
    ''' Holds one bounds rectangle per label index 0 to 11, matched by position to mlblName and
    ''' mcntHP_NAME. A new header slot needs a rectangle here as well as larger arrays, or the loop
    ''' in New goes out of range.
    ''' </summary>
    Private Shared ReadOnly mrecName() As Rectangle = {
        New Rectangle(250, 8, 500, 44), New Rectangle(10, 8, 220, 22), New Rectangle(10, 32, 220, 22),
        New Rectangle(10, 66, 80, 24), New Rectangle(90, 66, 60, 24), New Rectangle(170, 66, 80, 24),
        New Rectangle(250, 66, 60, 24), New Rectangle(330, 66, 64, 24), New Rectangle(394, 66, 70, 24),
        New Rectangle(480, 66, 100, 24), New Rectangle(590, 66, 100, 24), New Rectangle(700, 66, 290, 24)}

    Public Sub New()
        Height = 100
        BorderStyle = BorderStyle.FixedSingle
        For intI As Integer = 0 To 11
            mlblName(intI) = New Label With {.Bounds = mrecName(intI), .TextAlign = ContentAlignment.MiddleLeft}
            Controls.Add(mlblName(intI))
        Next
        ' Only the title label gets the large bold centred font. The other eleven keep the
        ' control's font and stay left aligned. fncFont is Shared, so it can be called here before
        ' any Frm顧客範囲 exists.
        mlblName(0).Font = Frm顧客範囲.fncFont(18, FontStyle.Bold)
        mlblName(0).TextAlign = ContentAlignment.MiddleCenter
    End Sub

    Public Sub mcntHP_Init()
        ' Every slot is cleared to Nothing, but the labels keep their old text until mcntHP_Disp
        ' runs.
        Array.Clear(mcntHP_NAME, 0, mcntHP_NAME.Length)
    End Sub

    Public Sub mcntHP_Disp()
        ' All twelve labels are rewritten on every call, so a caller can change any number of
        ' slots and redraw once.
        For intI As Integer = 0 To 11
            mlblName(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub
End Class

''' <summary>
''' キー部: キー 1～12（F1～F12、上段）と 13～24（Shift+F1～F12、下段）、メッセージ行、進捗バー。
''' 活性のキーを押すと FP_Click でそのキーを知らせる。
''' </summary>
Public Class CntFP
    Inherits UserControl
    ''' <summary>
    ''' Carries F1 to F12, with the Shift bit set for the lower row. These are the same Keys values
    ''' a real key press produces, so a handler can treat clicks and key presses alike.
    ''' </summary>
    Friend Event FP_Click(ByVal keyData As Keys)
    ''' <summary>
    ''' The arrays have 25 elements so that the index equals the key number 1 to 24. Element 0 is
    ''' never read.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    Public mcntFPintPbar(1) As Integer          '0: 全体 1: 処理済み
    Private mlblKey(24) As Label
    Private mlblMsg As New Label With {.Bounds = New Rectangle(6, 4, 770, 22), .BorderStyle = BorderStyle.FixedSingle,
                                        .BackColor = Color.White, .TextAlign = ContentAlignment.MiddleLeft}
    Private mpbrPbar As New ProgressBar With {.Bounds = New Rectangle(786, 6, 204, 18)}

    Public Sub New()
        Height = 116
        Controls.Add(mlblMsg)
        Controls.Add(mpbrPbar)
        For intI As Integer = 1 To 24
            Dim intCol As Integer = (intI - 1) Mod 12
            Dim keyData As Keys = CType(Keys.F1 + intCol, Keys) Or If(intI > 12, Keys.Shift, Keys.None)
            ' The column is (intI - 1) Mod 12. x is 6 + column * 81, plus 6 more pixels for each
            ' full group of four keys. For example, intI = 17 gives column 4, x = 6 + 324 + 6 =
            ' 336, row y = 32 + 42 = 74, and the key Shift+F5. Labels stay hidden until
            ' cntsubFP_Disp(1) runs.
            mlblKey(intI) = New Label With {.TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle,
                .Bounds = New Rectangle(6 + intCol * 81 + (intCol \ 4) * 6, 32 + ((intI - 1) \ 12) * 42, 78, 38), .Visible = False}
            ' keyData is declared inside the loop, so each lambda captures its own copy and every
            ' label reports its own key.
            AddHandler mlblKey(intI).Click, Sub() RaiseEvent FP_Click(keyData)
            Controls.Add(mlblKey(intI))
        Next
    End Sub

    Public Sub mcntFP_Init()
        ' The counts 25 and 2 are the full lengths of the arrays declared with bounds 24 and 1.
        Array.Clear(mcntFPintF_FUNC, 0, 25)
        Array.Clear(mcntFPstrL_NAME, 0, 25)
        Array.Clear(mcntFPstrB_NAME, 0, 25)
        Array.Clear(mcntFPcolBColor, 0, 25)
        Array.Clear(mcntFPcolFColor, 0, 25)
        Array.Clear(mcntFPintPbar, 0, 2)
        mcntFPstrMsg = ""
    End Sub

    ''' <summary>1: キー、5: メッセージ行 (mcntFPstrMsg)、6: 進捗 mcntFPintPbar(1) / mcntFPintPbar(0)。</summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Select Case intMode
            Case 1
                For intI As Integer = 1 To 24
                    With mlblKey(intI)
                        ' The key face has two lines split by vbLf: L_NAME on top and B_NAME
                        ' below.
                        .Text = mcntFPstrL_NAME(intI) & vbLf & mcntFPstrB_NAME(intI)
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                        .Enabled = mcntFPintF_FUNC(intI)
                        ' Visibility depends only on B_NAME. A key with only L_NAME set stays
                        ' hidden, and Len of Nothing is 0. A disabled label receives no mouse
                        ' clicks, so FP_Click is not raised for it.
                        .Visible = Len(mcntFPstrB_NAME(intI)) > 0
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh repaints at once, so the message appears even while the calling code
                ' keeps the UI thread busy.
                mlblMsg.Refresh()
            Case 6
                ' Maximum is set before Value, and Value is capped at Maximum because ProgressBar
                ' rejects a Value above Maximum. For example, totals 100 and 130 give Value 100.
                mpbrPbar.Maximum = mcntFPintPbar(0)
                mpbrPbar.Value = Math.Min(mcntFPintPbar(1), mcntFPintPbar(0))
                mpbrPbar.Refresh()
        End Select
    End Sub
End Class
