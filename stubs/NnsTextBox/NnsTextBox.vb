' Stand-in for the NnsTextBox control library, which no registry serves: the print-range dialog's
' From/To input box. A plain TextBox is all that MT2203 uses of it.
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
