''' <summary>The dialog's header (the dialog issue's work).</summary>
Public Class CntHP
    Inherits UserControl

    Public mcntHP_NAME(11) As String

    Public Sub mcntHP_Init()
    End Sub

    Public Sub mcntHP_Disp()
    End Sub
End Class
