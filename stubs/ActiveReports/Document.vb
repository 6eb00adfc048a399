' Stand-in for the document of the DataDynamics ActiveReports 6 report engine (the pages a run makes,
' their drawing, printing and PDF export), which no registry serves: the project's own code, written
' from what RptMT2203_Out and mFrmRptPrint call. There is no printer here: the stand-in printer
' writes each page as a PNG into SPOOL/<printer name> beside the program. The PDF is made with
' PDFsharp from the page images, the bookmarks becoming its outlines.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>One thing drawn on a page, in inches from the paper's top left.</summary>
    Public Class PageItem
        ''' <summary>T text, L line, F filled rectangle.</summary>
        Public Property Kind As String = "T"
        ''' <summary>The name of the control it was drawn from.</summary>
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Rect As RectangleF
        Public Property Size As Single
        Public Property Bold As Boolean
        Public Property Align As String = "L"
        Public Property Color As Color = Color.Black
        ''' <summary>Set for a page number, filled in when every page is laid out.</summary>
        Public Property Run As SummaryRunning?
    End Class

    Public Class Page
        Public ReadOnly Property Items As New List(Of PageItem)
        ''' <summary>The instance of the outermost group the page belongs to.</summary>
        Public Property Group As Integer
    End Class

    Public Class Bookmark
        ''' <summary>The levels separated by "\".</summary>
        Public Property Path As String = ""
        Public Property Page As Integer
    End Class

    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Bookmarks As New List(Of Bookmark)
        Public Property PaperWidth As Single = 11.69F
        Public Property PaperHeight As Single = 8.27F
        Public Property Margin As Single = 0.3F
        Public Property FontName As String = "IPAGothic"

        ''' <summary>Draws page intPage at sngDpi dots per inch.</summary>
        Public Function fncPageImage(intPage As Integer, sngDpi As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(PaperWidth * sngDpi), CInt(PaperHeight * sngDpi))
            bmp.SetResolution(sngDpi, sngDpi)
            Using g = Graphics.FromImage(bmp), sf As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
                g.Clear(Color.White)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.TextRenderingHint = TextRenderingHint.AntiAlias
                sf.LineAlignment = StringAlignment.Center
                For Each it In Pages(intPage).Items
                    Dim r As New RectangleF(it.Rect.X * sngDpi, it.Rect.Y * sngDpi, it.Rect.Width * sngDpi, it.Rect.Height * sngDpi)
                    Select Case it.Kind
                        Case "F"
                            Using br As New SolidBrush(it.Color)
                                g.FillRectangle(br, r)
                            End Using
                        Case "L"
                            Using pen As New Pen(it.Color, Math.Max(1, sngDpi / 100))
                                g.DrawLine(pen, r.X, r.Y, r.Right, r.Bottom)
                            End Using
                        Case Else
                            sf.Alignment = If(it.Align = "R", StringAlignment.Far, If(it.Align = "C", StringAlignment.Center, StringAlignment.Near))
                            Using f As New Font(FontName, it.Size * sngDpi / 72, If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel), br As New SolidBrush(it.Color)
                                g.DrawString(it.Text, f, br, r, sf)
                            End Using
                    End Select
                Next
            End Using
            Return bmp
        End Function

        ''' <summary>
        ''' Prints every page on the printer strPrinter. The stand-in printer writes page n as
        ''' SPOOL/&lt;printer&gt;/&lt;job time&gt;_nnn.png beside the program ("default" for no name).
        ''' </summary>
        Public Sub Print(strPrinter As String)
            Dim strName = If(String.IsNullOrWhiteSpace(strPrinter), "default", strPrinter.Trim())
            For Each ch In Path.GetInvalidFileNameChars()
                strName = strName.Replace(ch, "_"c)
            Next
            Dim strDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SPOOL", strName)
            Directory.CreateDirectory(strDir)
            Dim strJob = Now.ToString("yyyyMMdd_HHmmss_fff")
            For i = 0 To Pages.Count - 1
                Using bmp = fncPageImage(i, 150)
                    bmp.Save(Path.Combine(strDir, strJob & "_" & (i + 1).ToString("000") & ".png"), ImageFormat.Png)
                End Using
            Next
        End Sub

        ''' <summary>Writes the pages as a PDF file, one page image each, with the bookmarks as outlines.</summary>
        Public Sub ExportPdf(strFile As String)
            Using pdf As New PdfDocument
                Dim lst As New List(Of PdfPage)
                For i = 0 To Pages.Count - 1
                    Dim pp = pdf.AddPage()
                    pp.Width = XUnit.FromInch(PaperWidth)
                    pp.Height = XUnit.FromInch(PaperHeight)
                    Using bmp = fncPageImage(i, 200), ms As New MemoryStream
                        bmp.Save(ms, ImageFormat.Png)
                        ms.Position = 0
                        Using gfx = XGraphics.FromPdfPage(pp), img = XImage.FromStream(ms)
                            gfx.DrawImage(img, 0, 0, pp.Width.Point, pp.Height.Point)
                        End Using
                    End Using
                    lst.Add(pp)
                Next
                Dim nodes As New Dictionary(Of String, PdfOutline)
                For Each b In Bookmarks
                    Dim strKey = ""
                    Dim col = pdf.Outlines
                    For Each strPart In b.Path.Split("\"c)
                        strKey &= "\" & strPart
                        Dim o As PdfOutline = Nothing
                        If Not nodes.TryGetValue(strKey, o) Then
                            o = col.Add(strPart, lst(b.Page))
                            nodes(strKey) = o
                        End If
                        col = o.Outlines
                    Next
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class

End Namespace
