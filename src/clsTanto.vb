''' <summary>The operator master (the dialog issue's work).</summary>
Public Class clsTanto
    Inherits clsMaster
End Class
