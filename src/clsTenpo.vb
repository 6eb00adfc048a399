''' <summary>The store master: store names and the stores of a range.</summary>
Public Class clsTenpo
    Inherits clsMaster

    ''' <summary>The store's name; "" when the store is not in the master.</summary>
    Public Function Fnc店舗名称取得(ByVal intTenpo As Integer) As String
        Using cmd As New NpgsqlCommand("SELECT tenpo_nm FROM tenpo WHERE tenpo = @t", mcnnMate)
            cmd.Parameters.AddWithValue("t", intTenpo)
            Return If(CStr(cmd.ExecuteScalar()), "")
        End Using
    End Function

    ''' <summary>The stores of the master from intFrom to intTo, in code order.</summary>
    Public Function Fnc店舗範囲取得(ByVal intFrom As Integer, ByVal intTo As Integer) As List(Of Integer)
        Dim lstTenpo As New List(Of Integer)
        Using cmd As New NpgsqlCommand("SELECT tenpo FROM tenpo WHERE tenpo BETWEEN @f AND @t ORDER BY tenpo", mcnnMate)
            cmd.Parameters.AddWithValue("f", intFrom)
            cmd.Parameters.AddWithValue("t", intTo)
            Using rdr = cmd.ExecuteReader()
                While rdr.Read()
                    lstTenpo.Add(rdr.GetInt32(0))
                End While
            End Using
        End Using
        Return lstTenpo
    End Function
End Class
