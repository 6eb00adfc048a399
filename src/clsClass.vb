''' <summary>The class master: the zero rows of the class list and the class names.</summary>
Public Class clsClass
    Inherits clsMaster

    Public mintKaisya As Integer

    ''' <summary>
    ''' Adds a zero row (TENPO, CLASS) to dtbMain for each class of company mintKaisya from
    ''' intClassFrom to intClassTo: for each store of the store master from intTenpoFrom to
    ''' intTenpoTo when blnItemTenpo, and for store 99999 (all stores) when blnAllTenpo. Pairs already
    ''' in dtbMain (found by its primary key TENPO, CLASS) stay as they are.
    ''' </summary>
    Public Sub FncClass_DataTable_Get(ByVal dtbMain As DataTable, ByVal blnItemTenpo As Boolean, ByVal blnAllTenpo As Boolean,
                                      ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer,
                                      ByVal intClassFrom As Integer, ByVal intClassTo As Integer)
        Dim lstTenpo As New List(Of Integer)
        If blnItemTenpo Then lstTenpo = gobjTenpo.Fnc店舗範囲取得(intTenpoFrom, intTenpoTo)
        If blnAllTenpo Then lstTenpo.Add(99999)

        Dim lstClass = fncSelect("SELECT class FROM classmf WHERE kaisya = @p0 AND class BETWEEN @p1 AND @p2 ORDER BY class",
                                 mintKaisya, intClassFrom, intClassTo).Cast(Of Integer)()

        For Each intTenpo In lstTenpo
            For Each intClass In lstClass
                If dtbMain.Rows.Find(New Object() {intTenpo, intClass}) Is Nothing Then
                    Dim drowNew As DataRow = dtbMain.NewRow()
                    drowNew("TENPO") = intTenpo
                    drowNew("CLASS") = intClass
                    dtbMain.Rows.Add(drowNew)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The class's name; "" when it is not in the master. mintKaisya is set only when the class list
    ''' is loaded, so until then the company of the settings is used.
    ''' </summary>
    Public Function Fncクラス名称取得(ByVal intClass As Integer) As String
        Return If(CStr(fncSelect("SELECT class_nm FROM classmf WHERE kaisya = @p0 AND class = @p1",
                                 If(mintKaisya = 0, gintIni会社, mintKaisya), intClass).FirstOrDefault()), "")
    End Function
End Class
