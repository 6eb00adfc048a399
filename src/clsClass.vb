''' <summary>The class master (the extraction issue's work).</summary>
Public Class clsClass
    Inherits clsMaster

    Public mintKaisya As Integer

    Public Sub FncClass_DataTable_Get(ByVal dtbMain As DataTable, ByVal blnItemTenpo As Boolean, ByVal blnAllTenpo As Boolean,
                                      ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer,
                                      ByVal intClassFrom As Integer, ByVal intClassTo As Integer)
    End Sub

    Public Function Fncクラス名称取得(ByVal intClass As Integer) As String
        Return ""
    End Function
End Class
