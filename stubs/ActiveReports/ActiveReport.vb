' Stand-in for the DataDynamics ActiveReports engine (a commercial report renderer that is not
' served): own code written from its callers. A report loads its layout (a plain XML of our own,
' embedded in the report's assembly), runs its data events, and lays its sections out on pages
' drawn with System.Drawing (ReportDocument). Layout units are inches.
Imports System.Globalization
Imports System.Xml
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    ''' <summary>On a TextBox bound to "PageNumber": All counts every page (the page count), else
    ''' the box shows the page's own number.</summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Class ARControl
        Public Name As String
        Public Property Visible As Boolean = True
        Public Property Left As Single
        Public Top, Width, Height As Single
        Public Property Text As String
        ''' <summary>Field whose value the control shows after each fetch ("PageNumber": page number).</summary>
        Public DataField As String
        Friend Font As Font
        Friend Align As StringAlignment
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Property SummaryRunning As SummaryRunning
    End Class

    ''' <summary>A line from (Left, Top) to (Left + Width, Top + Height).</summary>
    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String
        Public Property Visible As Boolean = True
        Public Property BackColor As Color
        Public Height As Single
        Public ReadOnly Controls As New List(Of ARControl)
        Friend ReadOnly mlstBookmark As New List(Of String)
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Marks the section being formatted; the document lists the text with its page.</summary>
        Public Sub AddBookmark(ByVal strText As String)
            mlstBookmark.Add(strText)
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Friend ReadOnly mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            ''' <summary>True (the default) ends the data; a handler sets False for each row it supplies.</summary>
            Public EOF As Boolean = True
        End Class

        ''' <summary>Page images are drawn at this many dots per inch.</summary>
        Public Const DPI As Single = 150

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public ReadOnly Fields As New FieldCollection
        Private ReadOnly mdicSections As New Dictionary(Of String, Section)
        Private msngPageW As Single = 8.27F, msngPageH As Single = 11.69F, msngMargin As Single = 0.4F
        Private mdoc As ReportDocument

        ''' <summary>The pages of the last Run.</summary>
        Public ReadOnly Property Document As ReportDocument
            Get
                Return mdoc
            End Get
        End Property

        Public ReadOnly Property Sections(ByVal strName As String) As Section
            Get
                Return mdicSections(strName)
            End Get
        End Property

        ''' <summary>
        ''' Reads the layout resource strResource from typ's assembly: a Report element (PageWidth,
        ''' PageHeight, Margin, Font, FontSize) holding section elements named by type (Height,
        ''' Visible), each holding Label, TextBox and Line elements (Name, Left, Top, Width, Height,
        ''' Text, DataField, Visible, Align Near/Center/Far, FontSize, Bold, SummaryRunning).
        ''' Sections not in the layout are empty.
        ''' </summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Dim xml As New XmlDocument
            Using st As IO.Stream = typ.Assembly.GetManifestResourceStream(strResource)
                If st Is Nothing Then Throw New IO.FileNotFoundException("layout resource not found", strResource)
                xml.Load(st)
            End Using
            Dim xeRoot As XmlElement = xml.DocumentElement
            msngPageW = fncAtt(xeRoot, "PageWidth", msngPageW)
            msngPageH = fncAtt(xeRoot, "PageHeight", msngPageH)
            msngMargin = fncAtt(xeRoot, "Margin", msngMargin)
            Dim strFont As String = xeRoot.GetAttribute("Font")
            If strFont = "" Then strFont = "IPAGothic"
            Dim sngSize As Single = fncAtt(xeRoot, "FontSize", 9)
            mdicSections.Clear()
            For Each strName As String In {"ReportHeader", "PageHeader", "Detail", "PageFooter", "ReportFooter"}
                mdicSections(strName) = CType(fncNew(strName), Section)
                mdicSections(strName).Name = strName
            Next
            For Each xeSec As XmlElement In xeRoot.ChildNodes.OfType(Of XmlElement)
                Dim sec As Section = mdicSections(xeSec.LocalName)
                sec.Height = fncAtt(xeSec, "Height", 0)
                sec.Visible = xeSec.GetAttribute("Visible") <> "False"
                For Each xe As XmlElement In xeSec.ChildNodes.OfType(Of XmlElement)
                    Dim ctl As ARControl = CType(fncNew(xe.LocalName), ARControl)
                    ctl.Name = xe.GetAttribute("Name")
                    ctl.Left = fncAtt(xe, "Left", 0)
                    ctl.Top = fncAtt(xe, "Top", 0)
                    ctl.Width = fncAtt(xe, "Width", 0)
                    ctl.Height = fncAtt(xe, "Height", 0)
                    ctl.Text = xe.GetAttribute("Text")
                    ctl.DataField = xe.GetAttribute("DataField")
                    ctl.Visible = xe.GetAttribute("Visible") <> "False"
                    If xe.HasAttribute("Align") Then ctl.Align = CType([Enum].Parse(GetType(StringAlignment), xe.GetAttribute("Align")), StringAlignment)
                    If xe.HasAttribute("SummaryRunning") Then CType(ctl, TextBox).SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), xe.GetAttribute("SummaryRunning")), SummaryRunning)
                    ctl.Font = New Font(strFont, fncAtt(xe, "FontSize", sngSize), If(xe.GetAttribute("Bold") = "True", FontStyle.Bold, FontStyle.Regular))
                    sec.Controls.Add(ctl)
                Next
            Next
        End Sub

        Private Shared Function fncNew(ByVal strType As String) As Object
            Return Activator.CreateInstance(GetType(ActiveReport).Assembly.GetType("DataDynamics.ActiveReports." & strType, True))
        End Function

        Private Shared Function fncAtt(ByVal xe As XmlElement, ByVal strName As String, ByVal sngDefault As Single) As Single
            Dim strValue As String = xe.GetAttribute(strName)
            Return If(strValue = "", sngDefault, Single.Parse(strValue, CultureInfo.InvariantCulture))
        End Function

        ''' <summary>One formatted section as it is placed on a page.</summary>
        Private Class Band
            Public Y, Height As Single
            Public BackColor As Color
            Public ReadOnly Items As New List(Of Item)
            Public Bookmarks As String()
        End Class

        ''' <summary>A shown control with its text and position at format time.</summary>
        Private Structure Item
            Public Ctl As ARControl
            Public Text As String
            Public Left As Single
        End Structure

        ''' <summary>
        ''' Raises DataInitialize, then FetchData until EOF; after each row the fields are shown in
        ''' the controls bound to them and Detail is formatted and placed. The page header (and
        ''' footer) start every page; the report header comes first, the report footer last. The
        ''' pages are then drawn, with page number and count, into Document.
        ''' </summary>
        Public Sub Run()
            Dim lstPages As New List(Of List(Of Band))
            Dim sngY As Single
            Dim secFooter As Section = mdicSections("PageFooter")
            Dim sngBottom As Single = msngPageH - msngMargin - secFooter.Height
            Dim bkm As New List(Of KeyValuePair(Of String, Integer))
            Dim subPlace As Action(Of Band, Boolean) =
                Sub(band, blnFooter)
                    If band Is Nothing Then Return
                    band.Y = If(blnFooter, sngBottom, sngY)
                    lstPages(lstPages.Count - 1).Add(band)
                    If Not blnFooter Then sngY += band.Height
                    For Each strText As String In band.Bookmarks
                        bkm.Add(New KeyValuePair(Of String, Integer)(strText, lstPages.Count))
                    Next
                End Sub
            Dim subAdd As Action(Of Section) =
                Sub(sec)
                    Dim band As Band = fncFormat(sec)
                    If band Is Nothing Then Return
                    If lstPages.Count = 0 OrElse sngY + band.Height > sngBottom Then
                        lstPages.Add(New List(Of Band))
                        sngY = msngMargin
                        subPlace(fncFormat(mdicSections("PageHeader")), False)
                        subPlace(fncFormat(secFooter), True)
                    End If
                    subPlace(band, False)
                End Sub

            Dim fncFetch As Func(Of Boolean) =
                Function()
                    Dim e As New FetchEventArgs
                    RaiseEvent FetchData(Me, e)
                    If Not e.EOF Then subBind()
                    Return Not e.EOF
                End Function

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            subBind()
            Dim blnRow As Boolean = fncFetch()      'the first page's headers show the first row's fields
            subAdd(mdicSections("ReportHeader"))
            Do While blnRow
                subAdd(mdicSections("Detail"))
                blnRow = fncFetch()
            Loop
            subAdd(mdicSections("ReportFooter"))
            If lstPages.Count = 0 Then subAdd(New Section)

            mdoc = New ReportDocument
            mdoc.Bookmarks.AddRange(bkm)
            For intI As Integer = 0 To lstPages.Count - 1
                mdoc.Pages.Add(fncDraw(lstPages(intI), intI + 1, lstPages.Count))
            Next
        End Sub

        Private Sub subBind()
            Dim fld As Field = Nothing
            For Each sec As Section In mdicSections.Values
                For Each ctl As ARControl In sec.Controls
                    If ctl.DataField <> "" AndAlso Fields.mdic.TryGetValue(ctl.DataField, fld) Then ctl.Text = Convert.ToString(fld.Value)
                Next
            Next
        End Sub

        ''' <summary>Raises the section's Format, then takes what it shows now (Nothing when hidden).</summary>
        Private Function fncFormat(ByVal sec As Section) As Band
            sec.subFormat()
            Dim band As New Band With {.Height = sec.Height, .BackColor = sec.BackColor, .Bookmarks = sec.mlstBookmark.ToArray}
            sec.mlstBookmark.Clear()
            If Not sec.Visible Then Return Nothing
            For Each ctl As ARControl In sec.Controls
                If ctl.Visible Then band.Items.Add(New Item With {.Ctl = ctl, .Text = ctl.Text, .Left = ctl.Left})
            Next
            Return band
        End Function

        Private Function fncDraw(ByVal lstBand As List(Of Band), ByVal intPage As Integer, ByVal intCount As Integer) As Page
            Dim pg As New Page(New Bitmap(CInt(msngPageW * DPI), CInt(msngPageH * DPI)))
            pg.Image.SetResolution(DPI, DPI)
            Dim fmt As New StringFormat(StringFormatFlags.NoWrap) With {.LineAlignment = StringAlignment.Center}
            Dim rcOf As Func(Of Single, Single, Single, Single, RectangleF) =
                Function(x, y, w, h) New RectangleF((msngMargin + x) * DPI, y * DPI, w * DPI, h * DPI)
            Using g As Graphics = Graphics.FromImage(pg.Image)
                g.Clear(Color.White)
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
                For Each band As Band In lstBand
                    If band.BackColor.A > 0 Then
                        Using br As New SolidBrush(band.BackColor)
                            g.FillRectangle(br, rcOf(0, band.Y, msngPageW - 2 * msngMargin, band.Height))
                        End Using
                    End If
                    For Each it As Item In band.Items
                        Dim ctl As ARControl = it.Ctl
                        Dim rc As RectangleF = rcOf(it.Left, band.Y + ctl.Top, ctl.Width, ctl.Height)
                        If TypeOf ctl Is Line Then
                            g.DrawLine(Pens.Black, rc.Left, rc.Top, rc.Right, rc.Bottom)
                            Continue For
                        End If
                        Dim strText As String = it.Text
                        If ctl.DataField = "PageNumber" Then
                            strText = CStr(If(CType(ctl, TextBox).SummaryRunning = SummaryRunning.All, intCount, intPage))
                        End If
                        If String.IsNullOrEmpty(strText) Then Continue For
                        fmt.Alignment = ctl.Align
                        g.DrawString(strText, ctl.Font, Brushes.Black, rc, fmt)
                        pg.Texts.Add(New PageText With {.Text = strText, .Bounds = rc})
                    Next
                Next
            End Using
            Return pg
        End Function
    End Class

End Namespace
