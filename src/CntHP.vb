''' <summary>
''' The dialog's header: slot 0 the title, 1 the name, 2 the version, 3 to 8 the store, terminal and
''' operator captions with their values, 11 the printer. mcntHP_Disp shows the slots.
''' </summary>
Public Class CntHP
    Inherits UserControl

    Public mcntHP_NAME(11) As String

    Private ReadOnly mlbl(11) As Label
    ''' <summary>Position of each slot's label; slots 9 and 10 are not shown.</summary>
    Private Shared ReadOnly mintX() As Integer = {10, 430, 700, 10, 80, 170, 240, 330, 390, 0, 0, 470}
    Private Shared ReadOnly mintY() As Integer = {8, 14, 14, 60, 60, 60, 60, 60, 60, 0, 0, 60}

    Public Sub New()
        Height = 100
        Dock = DockStyle.Top
        BackColor = Color.SteelBlue
        For intI As Integer = 0 To 11
            mlbl(intI) = New Label With {.AutoSize = True, .ForeColor = Color.White, .Location = New Point(mintX(intI), mintY(intI)), .Visible = intI < 9 OrElse intI = 11}
            Controls.Add(mlbl(intI))
        Next
        mlbl(0).Font = New Font(Font.FontFamily, 20, FontStyle.Bold)
        mlbl(1).Font = New Font(Font.FontFamily, 14)
    End Sub

    ''' <summary>Empties every slot.</summary>
    Public Sub mcntHP_Init()
        For intI As Integer = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    ''' <summary>Shows the slots as they stand.</summary>
    Public Sub mcntHP_Disp()
        For intI As Integer = 0 To 11
            mlbl(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub
End Class
