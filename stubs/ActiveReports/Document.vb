' Stand-in for the ActiveReports document, its viewer, PDF export and the printer: own code
' written from its callers. The pages are images; the PDF holds them as JPEG, and since the printer
' is a device, printing writes each page as a PNG into a spool folder per printer name.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>A text drawn on a page, with its box in pixels.</summary>
    Public Class PageText
        Public Text As String
        Public Bounds As RectangleF
    End Class

    Public Class Page
        Public ReadOnly Image As Bitmap
        ''' <summary>The texts drawn, in drawing order.</summary>
        Public ReadOnly Texts As New List(Of PageText)
        Public Sub New(ByVal bmp As Bitmap)
            Image = bmp
        End Sub
    End Class

    Public Class ReportDocument
        Public ReadOnly Pages As New List(Of Page)
        ''' <summary>AddBookmark texts with the page number they fell on.</summary>
        Public ReadOnly Bookmarks As New List(Of KeyValuePair(Of String, Integer))

        ''' <summary>
        ''' Prints the pages on strPrinter ("default" when empty): one PNG per page into the folder
        ''' of that name under the spool root, the folder AR_SPOOL names (else "spool" beside the
        ''' exe).
        ''' </summary>
        Public Sub Print(ByVal strPrinter As String)
            Dim strRoot As String = Environment.GetEnvironmentVariable("AR_SPOOL")
            If String.IsNullOrEmpty(strRoot) Then strRoot = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spool")
            If String.IsNullOrEmpty(strPrinter) Then strPrinter = "default"
            Dim strDir As String = Path.Combine(strRoot, strPrinter.Trim)
            Directory.CreateDirectory(strDir)
            Dim strJob As String = DateTime.Now.ToString("yyyyMMdd_HHmmssfff")
            For intI As Integer = 0 To Pages.Count - 1
                Pages(intI).Image.Save(Path.Combine(strDir, strJob & "_" & (intI + 1).ToString("000") & ".png"), ImageFormat.Png)
            Next
        End Sub

        ''' <summary>Writes the pages to strFile as a PDF, one JPEG image filling each page.</summary>
        Public Sub ExportPdf(ByVal strFile As String)
            Using fs As New FileStream(strFile, FileMode.Create)
                Dim lstOffset As New List(Of Long)
                Dim subWrite As Action(Of String) =
                    Sub(s)
                        Dim byt As Byte() = Encoding.ASCII.GetBytes(s)
                        fs.Write(byt, 0, byt.Length)
                    End Sub
                Dim subObj As Action(Of String) =
                    Sub(s)
                        lstOffset.Add(fs.Position)
                        subWrite(lstOffset.Count & " 0 obj" & vbLf & s & vbLf & "endobj" & vbLf)
                    End Sub
                subWrite("%PDF-1.4" & vbLf)
                subObj("<< /Type /Catalog /Pages 2 0 R >>")
                Dim strKids As String = String.Join(" ", Enumerable.Range(0, Pages.Count).Select(Function(i) (3 + 3 * i) & " 0 R"))
                subObj("<< /Type /Pages /Kids [" & strKids & "] /Count " & Pages.Count & " >>")
                For Each pg As Page In Pages
                    Dim intN As Integer = lstOffset.Count + 1
                    Dim strW As String = (pg.Image.Width * 72 / pg.Image.HorizontalResolution).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
                    Dim strH As String = (pg.Image.Height * 72 / pg.Image.VerticalResolution).ToString("0.##", Globalization.CultureInfo.InvariantCulture)
                    subObj("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & strW & " " & strH & "] /Resources << /XObject << /Im0 " &
                           (intN + 2) & " 0 R >> >> /Contents " & (intN + 1) & " 0 R >>")
                    Dim strDraw As String = "q " & strW & " 0 0 " & strH & " 0 0 cm /Im0 Do Q"
                    subObj("<< /Length " & strDraw.Length & " >>" & vbLf & "stream" & vbLf & strDraw & vbLf & "endstream")
                    Dim byt As Byte()
                    Using ms As New MemoryStream
                        pg.Image.Save(ms, ImageFormat.Jpeg)
                        byt = ms.ToArray
                    End Using
                    lstOffset.Add(fs.Position)
                    subWrite(lstOffset.Count & " 0 obj" & vbLf & "<< /Type /XObject /Subtype /Image /Width " & pg.Image.Width & " /Height " & pg.Image.Height &
                             " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & byt.Length & " >>" & vbLf & "stream" & vbLf)
                    fs.Write(byt, 0, byt.Length)
                    subWrite(vbLf & "endstream" & vbLf & "endobj" & vbLf)
                Next
                Dim lngXref As Long = fs.Position
                subWrite("xref" & vbLf & "0 " & (lstOffset.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each lng As Long In lstOffset
                    subWrite(lng.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                subWrite("trailer" & vbLf & "<< /Size " & (lstOffset.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lngXref & vbLf & "%%EOF" & vbLf)
            End Using
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports

    ''' <summary>Shows a document's pages one under another (at 3/5 size), with its bookmarks on the left to jump to.</summary>
    Public Class Viewer
        Inherits UserControl
        Private ReadOnly mpnlPages As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .BackColor = Color.DimGray}
        Private ReadOnly mlstMarks As New ListBox With {.Dock = DockStyle.Left, .Width = 160}
        Private mdoc As ReportDocument

        Public Sub New()
            Controls.Add(mpnlPages)
            Controls.Add(mlstMarks)
            AddHandler mlstMarks.SelectedIndexChanged,
                Sub() If mlstMarks.SelectedIndex >= 0 Then mpnlPages.ScrollControlIntoView(mpnlPages.Controls(mdoc.Bookmarks(mlstMarks.SelectedIndex).Value - 1))
        End Sub

        Public Property Document As ReportDocument
            Get
                Return mdoc
            End Get
            Set(value As ReportDocument)
                mdoc = value
                mpnlPages.Controls.Clear()
                For Each pg As Page In value.Pages
                    mpnlPages.Controls.Add(New PictureBox With {.Image = pg.Image, .SizeMode = PictureBoxSizeMode.Zoom,
                                           .Size = New Size(pg.Image.Width * 3 \ 5, pg.Image.Height * 3 \ 5), .Margin = New Padding(12)})
                Next
                mlstMarks.Items.Clear()
                For Each bkm As KeyValuePair(Of String, Integer) In value.Bookmarks
                    mlstMarks.Items.Add(bkm.Key)
                Next
            End Set
        End Property
    End Class

End Namespace
