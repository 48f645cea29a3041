Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' 出力設定: 帳票・ＤＭの出力先プリンターを選び、画面定義ファイルの Xmlプリンター へ保存する。
''' </summary>
Public Class FrmMT1054_設定
    Inherits Form
    ''' <summary>
    ''' The same encoding is used for reading and for writing back, so the definition file keeps its
    ''' encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Public cmbプリンター As New ComboBox
    Private WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private btnCancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(420, 110)
        Controls.Add(New Label With {.Text = "プリンター", .Location = New Point(12, 18), .AutoSize = True})
        'インストール済みプリンター（一覧に無い名前も入力できる）
        For Each strPrinter As String In PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' Shows the current printer name even when it is not among the installed printers.
        cmbプリンター.Text = gstrPrinterNm
        cmbプリンター.SetBounds(100, 14, 300, 24)
        btnOK.SetBounds(220, 66, 85, 30)
        btnCancel.SetBounds(315, 66, 85, 30)
        Controls.AddRange(New Control() {cmbプリンター, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The handler makes a full round trip. It deserializes the whole definition file, changes
        ' only Xmlプリンター, and writes the whole object back, overwriting the file. The path is a
        ' plain concatenation with no separator added.
        Dim strFile As String = gstrAPL_PATH & gFrm顧客範囲.mstr画面定義_File
        Dim serializer As New XmlSerializer(GetType(mFrmMT1054.XmlData))
        Dim xml画面定義 As mFrmMT1054.XmlData
        Using objStreamReader As New StreamReader(strFile, Shift_JIS)
            xml画面定義 = CType(serializer.Deserialize(objStreamReader), mFrmMT1054.XmlData)
        End Using
        ' Trim removes stray spaces typed around the name.
        xml画面定義.Xmlプリンター = cmbプリンター.Text.Trim
        Using objStreamWriter As New StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(objStreamWriter, xml画面定義)
        End Using
        ' The global and header slot 11 change only after the file has been written. If reading or
        ' writing throws, they keep their old values.
        gstrPrinterNm = xml画面定義.Xmlプリンター
        gFrm顧客範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrm顧客範囲.CntHP.mcntHP_Disp()
    End Sub
End Class
