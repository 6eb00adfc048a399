''' <summary>
''' The extraction form. Each ShowDialog() shows it as a small form, sums the sales table urtzm (and
''' the budget table yosan) on gcnnMate as the parameters ask, puts the result into gudtOutTable_1
''' and closes itself.
''' </summary>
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
    Private mexError As Exception

    ''' <summary>urtzm's column for each gPara基本 number; yosan has the date (as ysdate), store and class.</summary>
    Private ReadOnly mstr基本Col() As String = {"", "urdate", "", "tenpo", "dbnri", "bunri", "bumon", "siire", "maker", "class",
                                                "syohn", "tanto", "tokui", "", "", "report", "", "", "", "itaku", "regi"}

    Public Sub New()
        Text = "集計明細"
        ClientSize = New Size(240, 40)
        ShowInTaskbar = False
        subPara_new()
    End Sub

    ''' <summary>No condition, no group (intGroup -1), no figure, no hint.</summary>
    Public Sub subPara_new()
        For intI As Integer = 0 To gPara基本.Length - 1
            gPara基本(intI) = New udtPara基本 With {.intGroup = -1}
        Next
        Array.Clear(gPara取得, 0, gPara取得.Length)
        Array.Clear(gPara明細, 0, gPara明細.Length)
        Array.Clear(gParaヒント, 0, gParaヒント.Length)
    End Sub

    ''' <summary>
    ''' Mono raises Shown inside ShowDialog before its message loop runs (a Close there leaves the
    ''' loop waiting for a message that never comes), and its Close does nothing while another modal
    ''' form is the active one; so the extraction is posted to the loop, and setting DialogResult ends
    ''' the dialog (which also lets the next ShowDialog raise Shown again).
    ''' </summary>
    Private Sub Frm集計明細_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        BeginInvoke(New MethodInvoker(AddressOf subRun))
    End Sub

    ''' <summary>Mono drops an exception of a posted call, so subRun keeps it and ShowDialog throws it to the caller.</summary>
    Public Shadows Function ShowDialog() As DialogResult
        mexError = Nothing
        ShowDialog = MyBase.ShowDialog()
        If mexError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(mexError).Throw()
    End Function

    Private Sub subRun()
        Try
            subExtract()
        Catch ex As Exception
            mexError = ex
        Finally
            DialogResult = DialogResult.OK
        End Try
    End Sub

    ''' <summary>
    ''' One query: the grouping keys as G + column (in intGroup order), the sums asked for, and the
    ''' budget of the same date, store and class ranges joined in full, so a group with only sales or
    ''' only budget comes back too, with 0 for what it lacks.
    ''' </summary>
    Private Sub subExtract()
        Dim lstKey = Enumerable.Range(0, gPara基本.Length).Where(Function(i) gPara基本(i).intGroup >= 0 AndAlso mstr基本Col(i) <> "").
                     OrderBy(Function(i) gPara基本(i).intGroup).Select(Function(i) mstr基本Col(i)).ToList()
        Dim bln予算 As Boolean = gPara取得(51).blnGetFlag
        Dim strKey = String.Concat(lstKey.Select(Function(s) s & ", "))
        Dim strGroup = If(lstKey.Count = 0, "", " GROUP BY " & String.Join(", ", lstKey))
        Dim lstCol = lstKey.Select(Function(s) If(bln予算, "COALESCE(u." & s & ", y." & s & ")", "u." & s) & " AS ""G" & s.ToUpper() & """").ToList()
        If gPara明細(1).blnGetFlag Then lstCol.Add("COALESCE(u.kosu, 0) AS ""URIALL_KOSU""")
        If gPara明細(2).blnGetFlag Then lstCol.Add("COALESCE(u.dkei, 0) AS ""URIALL_DKEI""")
        If gPara明細(4).blnGetFlag Then lstCol.Add("COALESCE(u.urkei, 0) AS ""URIALL_URKEI""")
        If bln予算 Then lstCol.Add("COALESCE(y.yos, 0) AS ""YOS_T_URKEI""")

        Using cmd As New NpgsqlCommand("", gcnnMate)
            Dim strWhereU = "", strWhereY = ""
            For Each intI In Enumerable.Range(0, gPara基本.Length).Where(Function(i) gPara基本(i).blnWhereFlag AndAlso mstr基本Col(i) <> "")
                cmd.Parameters.AddWithValue("f" & intI, gPara基本(intI).lngFrom)
                cmd.Parameters.AddWithValue("t" & intI, gPara基本(intI).lngTo)
                Dim strCond = " BETWEEN @f" & intI & " AND @t" & intI
                strWhereU &= " AND " & mstr基本Col(intI) & strCond
                If intI = 1 Then strWhereY &= " AND ysdate" & strCond
                If intI = 3 OrElse intI = 9 Then strWhereY &= " AND " & mstr基本Col(intI) & strCond
            Next
            cmd.CommandText = "SELECT" & gParaヒント(4).strHinto & " " & String.Join(", ", lstCol) &
                " FROM (SELECT " & strKey & "SUM(kosu) AS kosu, SUM(dkei) AS dkei, SUM(urkei) AS urkei FROM urtzm WHERE TRUE" & strWhereU & strGroup & ") u"
            If bln予算 Then
                cmd.CommandText &= " FULL JOIN (SELECT " & strKey & "SUM(yos_urkei) AS yos FROM yosan WHERE TRUE" & strWhereY & strGroup & ") y ON " &
                    If(lstKey.Count = 0, "TRUE", String.Join(" AND ", lstKey.Select(Function(s) "u." & s & " = y." & s)))
            End If
            gudtOutTable_1 = New DataTable
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(gudtOutTable_1)
            End Using
        End Using
    End Sub
End Class
