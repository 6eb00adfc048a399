''' <summary>The store master: store names and the stores of a range.</summary>
Public Class clsTenpo
    Inherits clsMaster

    ''' <summary>The store's name; "" when the store is not in the master.</summary>
    Public Function Fnc店舗名称取得(ByVal intTenpo As Integer) As String
        Return If(CStr(fncSelect("SELECT tenpo_nm FROM tenpo WHERE tenpo = @p0", intTenpo).FirstOrDefault()), "")
    End Function

    ''' <summary>The stores of the master from intFrom to intTo, in code order.</summary>
    Public Function Fnc店舗範囲取得(ByVal intFrom As Integer, ByVal intTo As Integer) As List(Of Integer)
        Return fncSelect("SELECT tenpo FROM tenpo WHERE tenpo BETWEEN @p0 AND @p1 ORDER BY tenpo", intFrom, intTo).Cast(Of Integer)().ToList()
    End Function
End Class
