''' <summary>
''' 帳票の表示・印字・PDF。RptMT1054_Out を作成・実行し、gintPrintType により 1:プレビュー（閉じるまで表示）
''' 2:gstrPrinterNm へ即印字（空ならば既定のプリンター） 3:gobjCommDB.mstrCSV_Write_File_Name へPDF出力。
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    ''' <summary>
    ''' The report is run before the switch, so all three outputs use the same pages. Any other
    ''' gintPrintType leaves the form empty and open.
    ''' </summary>
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rpt As New RptMT1054_Out
        rpt.Run()
        Select Case gintPrintType
            Case 1  'プレビュー
                ' The title is the program ID followed by the header title, with its full-width
                ' and half-width spaces removed.
                Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
                Me.Bounds = Screen.PrimaryScreen.WorkingArea
                Me.WindowState = FormWindowState.Maximized
                Me.Controls.Add(New DataDynamics.ActiveReports.Viewer With {.Dock = DockStyle.Fill, .Document = rpt.Document})
            Case 2  '即印字
                rpt.Document.Print(gstrPrinterNm)
                DialogResult = DialogResult.OK      '閉じる (Load での Close は Mono のモーダルループを終わらせない)
            Case 3  'PDF
                ' The target is the name chosen in pfcCSV_Write_Main, so that dialog is expected
                ' to have returned 0 before this runs.
                rpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                DialogResult = DialogResult.OK
        End Select
    End Sub
End Class
