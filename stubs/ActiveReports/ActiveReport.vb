' Stand-in for the DataDynamics ActiveReports 6 report engine (the report class, its fields, the
' layout loading and the run), which no registry serves: the project's own code, written from what
' RptMT2203_Out and mFrmRptPrint call.
Imports System.Globalization
Imports System.Xml
Imports DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mFields As New Dictionary(Of String, Field)
        Public Sub Add(name As String)
            mFields(name) = New Field
        End Sub
        Default Public ReadOnly Property Item(name As String) As Field
            Get
                Return mFields(name)
            End Get
        End Property
        ''' <summary>A copy of every field's value.</summary>
        Friend Function fncSnapshot() As Dictionary(Of String, Object)
            Return mFields.ToDictionary(Function(p) p.Key, Function(p) p.Value.Value)
        End Function
    End Class

    ''' <summary>
    ''' One fetched record: its fields' values, and which controls were shown once it was fetched
    ''' (FetchData may show or hide controls).
    ''' </summary>
    Friend Class Record
        Friend Values As Dictionary(Of String, Object)
        Friend Shown As Dictionary(Of ARControl, Boolean)
    End Class

    ''' <summary>
    ''' A report: a layout of sections (LoadLayout) filled record by record from FetchData. Run lays
    ''' the records out on pages of Document.
    ''' </summary>
    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        Public Event DataInitialize(sender As Object, e As EventArgs)
        Public Event FetchData(sender As Object, eArgs As FetchEventArgs)
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Global.DataDynamics.ActiveReports.Document.Document
        Private ReadOnly mSections As New List(Of Section)

        Public ReadOnly Property Sections(name As String) As Section
            Get
                Return mSections.First(Function(s) s.Name = name)
            End Get
        End Property

#Region "Layout"
        ''' <summary>
        ''' Reads the layout embedded in type's assembly under the name resource: a Report element
        ''' (paper W and H, margin M, font Font and size S, in inches and points) holding S elements
        ''' (sections: name N, type T, height H, group field F, NP new page, RP repeat) that hold
        ''' Label, TextBox and Line elements (name N, R "left,top,width,height", text T, field F,
        ''' output format O, alignment A, size S, bold B, V="0" hidden, Sum, Pg page number,
        ''' Run SummaryRunning), in the order of Controls.
        ''' </summary>
        Public Sub LoadLayout(type As Type, resource As String)
            Dim xml As New XmlDocument
            Using s = type.Assembly.GetManifestResourceStream(resource)
                xml.Load(s)
            End Using
            Dim root = xml.DocumentElement
            Document.PaperWidth = fncNum(root, "W", 11.69F)
            Document.PaperHeight = fncNum(root, "H", 8.27F)
            Document.Margin = fncNum(root, "M", 0.3F)
            Document.FontName = root.GetAttribute("Font")
            Dim sngSize = fncNum(root, "S", 9)
            mSections.Clear()
            For Each xs As XmlElement In root.SelectNodes("S")
                Dim sec As Section
                Select Case xs.GetAttribute("T")
                    Case "ReportHeader" : sec = New ReportHeader
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    Case "ReportFooter" : sec = New ReportFooter
                    Case Else : sec = New Detail
                End Select
                sec.Name = xs.GetAttribute("N")
                sec.Height = fncNum(xs, "H", 0)
                sec.DataField = xs.GetAttribute("F")
                sec.NewPage = xs.GetAttribute("NP") = "1"
                sec.Repeat = xs.GetAttribute("RP") = "1"
                sec.Visible = xs.GetAttribute("V") <> "0"
                For Each xc As XmlElement In xs.ChildNodes.OfType(Of XmlElement)()
                    Dim c As ARControl
                    Select Case xc.Name
                        Case "Label" : c = New Label
                        Case "Line" : c = New Line
                        Case Else : c = New TextBox
                    End Select
                    Dim r = xc.GetAttribute("R").Split(","c).Select(Function(v) Single.Parse(v, CultureInfo.InvariantCulture)).ToArray()
                    c.Name = xc.GetAttribute("N")
                    c.Left = r(0) : c.Top = r(1) : c.Width = r(2) : c.Height = r(3)
                    c.Text = xc.GetAttribute("T")
                    c.DataField = xc.GetAttribute("F")
                    c.OutputFormat = xc.GetAttribute("O")
                    c.Alignment = If(xc.GetAttribute("A") = "", "L", xc.GetAttribute("A"))
                    c.FontSize = fncNum(xc, "S", sngSize)
                    c.Bold = xc.GetAttribute("B") = "1"
                    c.Visible = xc.GetAttribute("V") <> "0"
                    If TypeOf c Is TextBox Then
                        With CType(c, TextBox)
                            .Sum = xc.GetAttribute("Sum") = "1"
                            .PageNumber = xc.GetAttribute("Pg") = "1"
                            If xc.HasAttribute("Run") Then .SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), xc.GetAttribute("Run")), SummaryRunning)
                        End With
                    End If
                    sec.Controls.Add(c)
                Next
                mSections.Add(sec)
            Next
        End Sub

        Private Shared Function fncNum(el As XmlElement, name As String, sngDefault As Single) As Single
            Return If(el.HasAttribute(name), Single.Parse(el.GetAttribute(name), CultureInfo.InvariantCulture), sngDefault)
        End Function
#End Region

#Region "Run"
        Private mHeads As List(Of Section)
        ''' <summary>The footer of each group level (Nothing where the layout has none).</summary>
        Private mFoots As Section()
        ''' <summary>The records of each open group, outermost first.</summary>
        Private ReadOnly mOpen As New List(Of List(Of Record))
        Private mPage As Page
        Private mY As Single
        Private mBodyTop As Single
        Private mintGroup As Integer
        Private mLast As Record

        ''' <summary>
        ''' Runs the report: DataInitialize once, then FetchData until EOF. Each record goes into the
        ''' bound controls; a group header prints when its field changes (its footer, with the sums of
        ''' the group, before it), each section's Format is raised just before it prints, and hidden
        ''' sections and controls are left out. Pages break by height and carry the page header and
        ''' the repeating group headers.
        ''' </summary>
        Public Sub Run()
            Document.Pages.Clear()
            Document.Bookmarks.Clear()
            mOpen.Clear()
            mPage = Nothing
            mintGroup = 0
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            mHeads = mSections.Where(Function(s) TypeOf s Is GroupHeader).ToList()
            Dim foots = mSections.Where(Function(s) TypeOf s Is GroupFooter).ToList()
            ' Footers nest the other way round: the first one closes the innermost group.
            ReDim mFoots(mHeads.Count - 1)
            For k = 0 To mHeads.Count - 1
                Dim j = mHeads.Count - 1 - k
                If j < foots.Count Then mFoots(k) = foots(j)
            Next
            Dim detail = mSections.FirstOrDefault(Function(s) TypeOf s Is Detail)

            mLast = Nothing
            Dim rec = fncFetch()
            subNewPage(rec, 0)
            subPrint(mSections.FirstOrDefault(Function(s) TypeOf s Is ReportHeader), rec, Nothing)
            Dim prev As Record = Nothing
            Do While rec IsNot Nothing
                Dim intLevel = 0
                If prev IsNot Nothing Then
                    intLevel = mHeads.Count
                    For k = 0 To mHeads.Count - 1
                        If fncKey(prev, k) <> fncKey(rec, k) Then intLevel = k : Exit For
                    Next
                    subClose(intLevel, prev)
                End If
                For k = intLevel To mHeads.Count - 1
                    If k = 0 Then mintGroup += 1
                    If mHeads(k).NewPage AndAlso mY > mBodyTop Then
                        subNewPage(rec, k)
                    ElseIf k = 0 AndAlso mY <= mBodyTop Then
                        mPage.Group = mintGroup
                    End If
                    mOpen.Add(New List(Of Record))
                    subPrint(mHeads(k), rec, Nothing)
                Next
                For Each g In mOpen
                    g.Add(rec)
                Next
                subPrint(detail, rec, Nothing)
                prev = rec
                rec = fncFetch()
            Loop
            If prev IsNot Nothing Then subClose(0, prev)
            subPrint(mSections.FirstOrDefault(Function(s) TypeOf s Is ReportFooter), prev, Nothing)
            subEndPage()
            subPageNumbers()
        End Sub

        Private Function fncFetch() As Record
            Dim e As New FetchEventArgs
            RaiseEvent FetchData(Me, e)
            If e.EOF Then Return Nothing
            mLast = New Record With {.Values = Fields.fncSnapshot(), .Shown = mSections.SelectMany(Function(s) s.Controls).ToDictionary(Function(c) c, Function(c) c.Visible)}
            Return mLast
        End Function

        Private Function fncKey(rec As Record, k As Integer) As String
            Dim v As Object = Nothing
            rec.Values.TryGetValue(mHeads(k).DataField, v)
            Return If(v Is Nothing, "", CStr(v))
        End Function

        ''' <summary>Prints the footers of the groups from the innermost down to intLevel and closes them.</summary>
        Private Sub subClose(intLevel As Integer, prev As Record)
            For k = mOpen.Count - 1 To intLevel Step -1
                subPrint(mFoots(k), prev, mOpen(k))
                mOpen.RemoveAt(k)
            Next
        End Sub

        ''' <summary>Where the page footer begins.</summary>
        Private Function fncBottom() As Single
            Dim pf = mSections.FirstOrDefault(Function(s) TypeOf s Is PageFooter)
            Return Document.PaperHeight - Document.Margin - If(pf IsNot Nothing AndAlso pf.Visible, pf.Height, 0)
        End Function

        ''' <summary>
        ''' Prints sec with the values of rec. A footer (records: its group's) prints as things stood
        ''' at the last record of its group, the next record being fetched already: with that
        ''' record's values, and its controls shown as they were when it was fetched.
        ''' </summary>
        Private Sub subPrint(sec As Section, rec As Record, records As List(Of Record))
            If sec Is Nothing Then Return
            If records IsNot Nothing AndAlso rec IsNot Nothing Then
                For Each c In sec.Controls
                    c.Visible = rec.Shown(c)
                Next
            End If
            sec.subBind(If(rec Is Nothing, Nothing, rec.Values), If(records Is Nothing, Nothing, records.Select(Function(r) r.Values)))
            sec.mBookmarks.Clear()
            sec.subRaiseFormat()
            If Not sec.Visible OrElse sec.Height <= 0 Then Return
            If mY + sec.Height > fncBottom() AndAlso mY > mBodyTop Then
                ' A group header breaks without repeating itself or the groups inside it.
                Dim intHead = mHeads.IndexOf(sec)
                subNewPage(rec, If(intHead >= 0, intHead, mOpen.Count))
            End If
            subRender(sec)
        End Sub

        Private Sub subRender(sec As Section)
            Dim sngX = Document.Margin
            If sec.BackColor.A > 0 Then
                mPage.Items.Add(New PageItem With {.Kind = "F", .Rect = New RectangleF(sngX, mY, Document.PaperWidth - 2 * sngX, sec.Height), .Color = sec.BackColor})
            End If
            For Each c In sec.Controls.Where(Function(x) x.Visible)
                Dim it As New PageItem With {.Name = c.Name, .Text = c.Text, .Rect = New RectangleF(sngX + c.Left, mY + c.Top, c.Width, c.Height),
                                             .Size = c.FontSize, .Bold = c.Bold, .Align = c.Alignment, .Kind = If(TypeOf c Is Line, "L", "T")}
                Dim txt = TryCast(c, TextBox)
                If txt IsNot Nothing AndAlso txt.PageNumber Then it.Run = txt.SummaryRunning
                mPage.Items.Add(it)
            Next
            For Each b In sec.mBookmarks
                Document.Bookmarks.Add(New Bookmark With {.Path = b, .Page = Document.Pages.Count - 1})
            Next
            mY += sec.Height
        End Sub

        ''' <summary>Ends the page and starts the next, repeating the headers of the open groups below intRepeat.</summary>
        Private Sub subNewPage(rec As Record, intRepeat As Integer)
            If mPage IsNot Nothing Then subEndPage()
            mPage = New Page With {.Group = mintGroup}
            Document.Pages.Add(mPage)
            mY = Document.Margin
            mBodyTop = Single.MaxValue
            subPrint(mSections.FirstOrDefault(Function(s) TypeOf s Is PageHeader), rec, Nothing)
            For k = 0 To Math.Min(intRepeat, mOpen.Count) - 1
                If mHeads(k).Repeat Then subPrint(mHeads(k), rec, Nothing)
            Next
            mBodyTop = mY
        End Sub

        Private Sub subEndPage()
            Dim pf = mSections.FirstOrDefault(Function(s) TypeOf s Is PageFooter)
            If pf Is Nothing Then Return
            mY = Document.PaperHeight - Document.Margin - pf.Height
            mBodyTop = Single.MaxValue
            subPrint(pf, mLast, Nothing)
        End Sub

        ''' <summary>Page numbers are known only when every page is laid out.</summary>
        Private Sub subPageNumbers()
            Dim pages = Document.Pages
            For i = 0 To pages.Count - 1
                Dim p = pages(i)
                For Each it In p.Items.Where(Function(x) x.Run.HasValue)
                    Select Case it.Run.Value
                        Case SummaryRunning.All : it.Text = CStr(i + 1)
                        Case SummaryRunning.Group : it.Text = CStr(pages.Take(i + 1).Where(Function(x) x.Group = p.Group).Count())
                        Case Else : it.Text = CStr(pages.Where(Function(x) x.Group = p.Group).Count())
                    End Select
                Next
            Next
        End Sub
#End Region
    End Class

End Namespace
