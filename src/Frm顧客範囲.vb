Imports System.Data.OracleClient

''' <summary>SKELETON (issue 3 completes it): the range screen.</summary>
Public Class Frm顧客範囲
    Inherits Form
    Public Event Frm顧客範囲_Out(ByVal e As Integer)
    Public Event Frm顧客範囲_Lost(ByVal e As Integer)
    Public Event Frm顧客範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frm顧客範囲_ShownGo()

    Public mstr画面定義_File As String
    Public gudtCommandData() As CommandData
    Public gudtチェックボックス項目Data() As ボックス項目Data
    Public gudtラジオボックス項目Data() As ボックス項目Data
    Public gudt項目Data() As 項目Data
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As OracleConnection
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

    Public Sub New()
        gcntFP = CntFP
        For Each rbn As RadioButton In {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5}     'test wiring (issue 3 replaces this form)
            AddHandler rbn.CheckedChanged, Sub() RaiseEvent Frm顧客範囲_Rbn1Chg(1)
        Next
    End Sub

    Public Sub subFkey_Function()
    End Sub

    Public Sub subKey_Press(ByVal keyData As Keys)
        Dim intKey As Integer = (keyData And Keys.KeyCode) - Keys.F1 + 1
        If (keyData And Keys.Shift) = Keys.Shift Then intKey += 12
        If Fkey(intKey) Then RaiseEvent Frm顧客範囲_Out(intKey)
    End Sub

    Private Sub Frm顧客範囲_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RaiseEvent Frm顧客範囲_ShownGo()
    End Sub
End Class

Public Class CntHP
    Inherits UserControl
    Public mcntHP_NAME(11) As String
    Public Sub mcntHP_Init()
    End Sub
    Public Sub mcntHP_Disp()
    End Sub
End Class

Public Class CntFP
    Inherits UserControl
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    Public mcntFPintPbar(1) As Integer
    Public Sub mcntFP_Init()
    End Sub
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
    End Sub
End Class
