''' <summary>
''' A master helper: each holds the connection and the common object that Load hands it.
''' </summary>
Public Class clsMaster
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB

    ''' <summary>Runs strSql on mcnnMate with values as @p0, @p1, ...; the first column of every row.</summary>
    Protected Function fncSelect(ByVal strSql As String, ByVal ParamArray values() As Object) As List(Of Object)
        Dim lst As New List(Of Object)
        Using cmd As New NpgsqlCommand(strSql, mcnnMate)
            For intI As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & intI, values(intI))
            Next
            Using rdr = cmd.ExecuteReader()
                While rdr.Read()
                    lst.Add(rdr.GetValue(0))
                End While
            End Using
        End Using
        Return lst
    End Function
End Class

''' <summary>The system master: the fiscal-year start and closing day of a company.</summary>
Public Class clsSystm
    Inherits clsMaster

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        mudtSYSTM(0) = New udtSYSTM
    End Sub

    ''' <summary>Reads the company's row; False when the company has none.</summary>
    Public Function fncシステム_get() As Boolean
        Using cmd As New NpgsqlCommand("SELECT hajime, sime FROM systm WHERE kaisya = @k", mcnnMate)
            cmd.Parameters.AddWithValue("k", mudtSYSTM(0).mintKAISYA)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                Return True
            End Using
        End Using
    End Function
End Class
