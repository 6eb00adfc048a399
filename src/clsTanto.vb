''' <summary>The operator master: the level of an operator code, for the dialog's 担当者 key.</summary>
Public Class clsTanto
    Inherits clsMaster

    Public mintTANTO_LEVEL As Integer

    ''' <summary>Reads the operator's level into mintTANTO_LEVEL; False when the code is not in the master.</summary>
    Public Function fnc担当者_get(ByVal intTanto As Integer) As Boolean
        Dim lstLevel = fncSelect("SELECT tanto_level FROM tanto WHERE tanto = @p0", intTanto)
        If lstLevel.Count = 0 Then Return False
        mintTANTO_LEVEL = CInt(lstLevel(0))
        Return True
    End Function
End Class
