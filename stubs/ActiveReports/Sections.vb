' Stand-in for the sections and controls of the DataDynamics ActiveReports 6 report engine, which no
' registry serves: the project's own code, written from what RptMT2203_Out calls.
Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' How far a sum or a page number runs. For a page-number box (layout Pg="1"): None prints the
    ''' number of pages of the outermost group, Group the page number within that group, All the
    ''' page number over the whole report.
    ''' </summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    ''' <summary>A control of a section, placed by the layout (inches from the section's top left).</summary>
    Public Class ARControl
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        ''' <summary>The field whose value the control shows; "" for a fixed text.</summary>
        Public Property DataField As String = ""
        ''' <summary>Format string for a value that is not text (a sum).</summary>
        Public Property OutputFormat As String = ""
        ''' <summary>L, C or R.</summary>
        Public Property Alignment As String = "L"
        Public Property FontSize As Single
        Public Property Bold As Boolean
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Property SummaryRunning As SummaryRunning
        ''' <summary>The layout asks for the sum of DataField over the group of the section.</summary>
        Public Property Sum As Boolean
        ''' <summary>The box prints a page number, counted as SummaryRunning says.</summary>
        Public Property PageNumber As Boolean
    End Class

    ''' <summary>A line from (Left, Top) to (Left + Width, Top + Height).</summary>
    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Event Format(sender As Object, e As EventArgs)
        Public ReadOnly Property Controls As New List(Of ARControl)
        Public Property Visible As Boolean = True
        Public Property BackColor As Color
        Public Property Name As String = ""
        Public Property Height As Single
        ''' <summary>Group sections: the field whose change starts a new group.</summary>
        Public Property DataField As String = ""
        ''' <summary>Group header: starts a new page for each new group.</summary>
        Public Property NewPage As Boolean
        ''' <summary>Group header: printed again at the top of every page while its group lasts.</summary>
        Public Property Repeat As Boolean
        Friend ReadOnly mBookmarks As New List(Of String)

        ''' <summary>Marks this print of the section in the document's bookmarks; "\" nests the levels.</summary>
        Public Sub AddBookmark(text As String)
            mBookmarks.Add(text)
        End Sub

        Friend Sub subRaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Puts the record's values into the bound controls; a summing box takes the sum of its
        ''' field over records (text such as "1,234" counts by its number, blank as 0).
        ''' </summary>
        Friend Sub subBind(values As Dictionary(Of String, Object), records As IEnumerable(Of Dictionary(Of String, Object)))
            For Each c In Controls
                If c.DataField = "" Then Continue For
                Dim txt = TryCast(c, TextBox)
                Dim v As Object = Nothing
                If txt IsNot Nothing AndAlso txt.Sum AndAlso records IsNot Nothing Then
                    Dim decSum As Decimal = 0
                    For Each r In records
                        Dim o As Object = Nothing
                        If r.TryGetValue(c.DataField, o) AndAlso IsNumeric(o) Then decSum += CDec(o)
                    Next
                    v = decSum
                ElseIf values IsNot Nothing Then
                    values.TryGetValue(c.DataField, v)
                End If
                If v Is Nothing Then
                    c.Text = ""
                ElseIf TypeOf v Is String OrElse c.OutputFormat = "" Then
                    c.Text = CStr(v)
                Else
                    c.Text = Microsoft.VisualBasic.Format(v, c.OutputFormat)
                End If
            Next
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

End Namespace
