''' <summary>The master look-up form of the system; MT2203 only hands it the connection.</summary>
Public Class FrmMs_Get
    Inherits Form

    Public mcnnMate As NpgsqlConnection
End Class
