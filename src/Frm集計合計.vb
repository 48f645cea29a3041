Imports System.Data.OracleClient

''' <summary>SKELETON (issue 4 completes it): 売上の集計合計。</summary>
Public Class Frm集計合計
    Inherits Form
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

    Public Sub subPara_new()
    End Sub

    ' Until issue 4: nothing is summed; the form closes as soon as it is shown (each time).
    Private Sub Frm集計合計_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then BeginInvoke(New MethodInvoker(AddressOf Close))
    End Sub
End Class
