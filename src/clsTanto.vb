''' <summary>The operator master: the level of an operator code, for the dialog's 担当者 key.</summary>
Public Class clsTanto
    Inherits clsMaster

    Public mintTANTO_LEVEL As Integer

    ''' <summary>Reads the operator's level into mintTANTO_LEVEL; False when the code is not in the master.</summary>
    Public Function fnc担当者_get(ByVal intTanto As Integer) As Boolean
        Using cmd As New NpgsqlCommand("SELECT tanto_level FROM tanto WHERE tanto = @t", mcnnMate)
            cmd.Parameters.AddWithValue("t", intTanto)
            Dim objLevel As Object = cmd.ExecuteScalar()
            If objLevel Is Nothing Then Return False
            mintTANTO_LEVEL = CInt(objLevel)
            Return True
        End Using
    End Function
End Class
