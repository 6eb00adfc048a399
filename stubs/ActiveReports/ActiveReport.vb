' Stand-in for the DataDynamics ActiveReports 6 report engine, which no registry serves.
' Declarations only for now: the engine itself is the report issue's work.
Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Class ARControl
        Public Property Text As String = ""
        Public Property Visible As Boolean = True
        Public Property Left As Single
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Property SummaryRunning As SummaryRunning
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Event Format(sender As Object, e As EventArgs)
        Public ReadOnly Property Controls As New List(Of ARControl)
        Public Property Visible As Boolean = True
        Public Property BackColor As Color
        Public Sub AddBookmark(text As String)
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
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean
        End Class

        Public Event DataInitialize(sender As Object, e As EventArgs)
        Public Event FetchData(sender As Object, eArgs As FetchEventArgs)
        Public ReadOnly Property Fields As New FieldCollection
        Private ReadOnly mSections As New Dictionary(Of String, Section)

        Public ReadOnly Property Sections(name As String) As Section
            Get
                Return mSections(name)
            End Get
        End Property

        Public Sub LoadLayout(type As Type, resource As String)
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document
    Public Class Document
    End Class
End Namespace
