''' <summary>The extraction form (the extraction issue's work).</summary>
Public Class Frm集計明細
    Inherits Form

    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer
    Public gPara基本(20) As udtPara基本
    Public gPara取得(51) As udtPara取得
    Public gPara明細(4) As udtPara取得
    Public gParaヒント(4) As udtParaヒント
    Public gudtOutTable_1 As New DataTable

    Public Sub subPara_new()
    End Sub
End Class
