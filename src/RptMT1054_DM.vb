Imports DataDynamics.ActiveReports

''' <summary>ＤＭ（はがき宛名面）: 1顧客1ページに 〒郵便番号・住所・氏名 様。</summary>
Public Class RptMT1054_DM
    Inherits ActiveReport
    Private mdtbDM As DataTable
    ''' <summary>
    ''' A cursor into mdtbDM. FetchData advances it by one row per record.
    ''' </summary>
    Private mintI As Integer = 0

    Public Sub New(ByVal dtbDM As DataTable)
        MyBase.New()
        mdtbDM = dtbDM
        Me.LoadLayout(Me.GetType, "MT1054.RptMT1054_DM.rpx")
    End Sub

    Private Sub RptMT1054_DM_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' These names match the ones FetchData fills.
        Fields.Add("ZIP")
        Fields.Add("ADDR1")
        Fields.Add("ADDR2")
        Fields.Add("ADDR3")
        Fields.Add("NM")
    End Sub

    Private Sub RptMT1054_DM_FetchData(ByVal sender As Object, ByVal eArgs As ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        ' With 3 rows, mintI 0 to 2 fill records and mintI 3 ends the report. An empty table ends
        ' it on the first call.
        If mintI > mdtbDM.Rows.Count - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If
        With mdtbDM.Rows(mintI)
            Fields("ZIP").Value = "〒" & CStr(.Item("ZIP")).Trim
            Fields("ADDR1").Value = CStr(.Item("ADDR1")).Trim
            Fields("ADDR2").Value = CStr(.Item("ADDR2")).Trim
            Fields("ADDR3").Value = CStr(.Item("ADDR3")).Trim
            ' A full-width space separates the name from 様.
            Fields("NM").Value = CStr(.Item("NM")).Trim & "　様"
        End With
        mintI += 1
        eArgs.EOF = False
    End Sub
End Class
