''' <summary>The store master (the extraction issue's work).</summary>
Public Class clsTenpo
    Inherits clsMaster

    Public Function Fnc店舗名称取得(ByVal intTenpo As Integer) As String
        Return ""
    End Function
End Class
