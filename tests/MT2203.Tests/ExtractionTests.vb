Imports System.Reflection

''' <summary>The extraction: date ranges, the class and store masters, gFrm集計明細 and subプリント実行処理.</summary>
Public Class ExtractionTests

    ''' <summary>
    ''' Opens the test database on fresh globals, then sets company 1 and processing store 99999,
    ''' the code the all-stores rows carry below; the form is only constructed, never shown.
    ''' </summary>
    Private Shared Function Connect() As mFrmMT2203
        OpenDb()
        gintIni会社 = 1 : gintIni処理店舗 = 99999
        Return New mFrmMT2203
    End Function

    ''' <summary>
    ''' Calls a private, parameterless instance method by name through reflection and returns its
    ''' result; an exception thrown inside reaches the caller wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Private Shared Function Invoke(ByVal frm As mFrmMT2203, ByVal name As String) As Object
        Return GetType(mFrmMT2203).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
    End Function

    ''' <summary>
    ''' Sets start and end to the same date and runs the day-range calculation, then the month/year
    ''' one. It returns week start, week end, month start, month end and fiscal-year end, so callers
    ''' take the first two for the week and skip them for the month and year.
    ''' </summary>
    Private Shared Function Ranges(ByVal intDate As Integer, ByVal int週開始 As Integer, ByVal int締日 As Integer, ByVal int期首 As Integer) As Integer()
        Dim obj As New cls日付管理 With {.mint週開始 = int週開始, .mint締日 = int締日, .mint期首 = int期首, .mintStartDate = intDate, .mintEndDate = intDate}
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Return {obj.mintStart週日付, obj.mintEnd週日付, obj.mintStart月日付, obj.mintEnd月日付, obj.mintEnd年日付}
    End Function

    <Fact>
    Public Sub DateRanges_Week_ClosingDayMonth_CalendarMonth_FiscalYearEnd()
        ' 2026/12/15 is a Tuesday. Week from Sunday (0), from Tuesday (2) and from Wednesday (3).
        Assert.Equal({20261213, 20261219}, Ranges(20261215, 0, 0, 4).Take(2))
        ' With Tuesday as the week start, the date is itself the start, so the week runs 12/15 to
        ' 12/21. With Wednesday, the latest Wednesday is 12/09, giving 12/09 to 12/15.
        Assert.Equal({20261215, 20261221}, Ranges(20261215, 2, 0, 4).Take(2))
        Assert.Equal({20261209, 20261215}, Ranges(20261215, 3, 0, 4).Take(2))
        ' Closing day 20: the month closing on the 20th; the fiscal year from April closes on 3/20.
        Assert.Equal({20261121, 20261220, 20270320}, Ranges(20261215, 0, 20, 4).Skip(2))
        ' The 21st is past closing day 20, so the month moves on to 12/21 through 1/20, while the
        ' fiscal year still closes on 2027/03/20.
        Assert.Equal({20261221, 20270120, 20270320}, Ranges(20261221, 0, 20, 4).Skip(2))
        ' 2027/03/25 lies past that year's 3/20 close, so the month becomes 3/21 to 4/20 and the
        ' year ends 2028/03/20.
        Assert.Equal({20270321, 20270420, 20280320}, Ranges(20270325, 0, 20, 4).Skip(2))
        ' Closing day 30 falls on February's last day.
        Assert.Equal({20270131, 20270228}, Ranges(20270215, 0, 30, 4).Skip(2).Take(2))
        ' 0 and 31: the calendar month.
        Assert.Equal({20261201, 20261231, 20270331}, Ranges(20261215, 0, 0, 4).Skip(2))
        ' Closing day 31 acts like 0: February 2024 ends on the leap day 29, and with the fiscal
        ' year from January the year ends 12/31.
        Assert.Equal({20240201, 20240229, 20241231}, Ranges(20240215, 0, 31, 1).Skip(2))
    End Sub

    ''' <summary>
    ''' sub日付範囲_Set fills gudtDataHani with current (S, E) and prior-year (ZS, ZE) dates per period.
    ''' Type 1 steps back a day per period. Type 2, with Monday weeks, runs period 0 from 12/14 to
    ''' the date itself. Type 3 takes closing-20 months, period 0 ending at the date. Type 4 takes
    ''' the months of the fiscal year, period 0 being its last (2027/02/21 to 03/20).
    ''' </summary>
    <Fact>
    Public Sub DateRangeSet_EachPeriodType_WithPriorYearForRatioType2()
        OnUi(Sub()
                 ' Needs no database, only fresh globals; the date is read from the print-range
                 ' dialog's text box.
                 NewProgram()
                 Dim frm As New mFrmMT2203
                 gFrmプリント範囲.txt日付From.Text = "2026/12/15"
                 gintIni週開始曜日 = 1 : gint期首 = 4 : gint締日 = 20 : gintRituType = 2
                 ' Per type: periods 0, 1 and 12 as S, E, ZS, ZE.
                 Dim expect = {
                     ({20261215, 20261215, 20251215, 20251215}, {20261214, 20261214, 20251214, 20251214}, {20261203, 20261203, 20251203, 20251203}),
                     ({20261214, 20261215, 20251215, 20251215}, {20261207, 20261213, 20251208, 20251214}, {20260921, 20260927, 20250922, 20250928}),
                     ({20261121, 20261215, 20251121, 20251215}, {20261021, 20261120, 20251021, 20251120}, {20251121, 20251220, 20241121, 20241220}),
                     ({20270221, 20270320, 20260221, 20260320}, {20270121, 20270220, 20260121, 20260220}, {20260221, 20260320, 20250221, 20250320})}
                 For intType = 1 To 4
                     gint推移Type = intType
                     Invoke(frm, "sub日付範囲_Set")
                     Dim got = {0, 1, 12}.Select(Function(i) {gudtDataHani(i).intDate_S, gudtDataHani(i).intDate_E, gudtDataHani(i).intDate_ZS, gudtDataHani(i).intDate_ZE}).ToArray()
                     Dim e = expect(intType - 1)
                     Assert.Equal({e.Item1, e.Item2, e.Item3}, got)
                 Next
                 ' Closing day 30 from a 31st: each month closes the day before the next one starts.
                 gint締日 = 30 : gint推移Type = 3
                 ' 5/31 is past closing day 30, so period 1 is 5/01 to 5/30. April closes on 4/30
                 ' because it has only 30 days, and March closes on 3/30, so period 2 starts on
                 ' 3/31.
                 gFrmプリント範囲.txt日付From.Text = "2026/05/31"
                 Invoke(frm, "sub日付範囲_Set")
                 Assert.Equal({20260501, 20260530, 20250501, 20250530}, {gudtDataHani(1).intDate_S, gudtDataHani(1).intDate_E, gudtDataHani(1).intDate_ZS, gudtDataHani(1).intDate_ZE})
                 Assert.Equal({20260331, 20260430}, {gudtDataHani(2).intDate_S, gudtDataHani(2).intDate_E})
             End Sub)
    End Sub

    <Fact>
    Public Sub ClassList_PerStoreOfTheRange_AndAllStoresRow_AndTheNames()
        OnUi(Sub()
                 Connect()
                 Sql("DELETE FROM tenpo; DELETE FROM classmf")
                 ' Class 10 exists for companies 1 and 2 under different names; class 30 and store
                 ' 3 lie outside the ranges used below.
                 Sql("INSERT INTO tenpo VALUES (1, '本店'), (2, '駅前店'), (3, '郊外店'); INSERT INTO classmf VALUES (1, 10, '野菜'), (1, 20, '果物'), (1, 30, '魚'), (2, 10, '他社')")
                 Dim dtb As New DataTable
                 dtb.Columns.Add("TENPO", GetType(Integer)) : dtb.Columns.Add("CLASS", GetType(Integer))
                 dtb.Columns.Add("URKEI", GetType(Decimal)).DefaultValue = 0D
                 ' Keyed on store and class with URKEI defaulting to 0, so rows the class master
                 ' adds show 0 and the existing (1,10) row keeps its 5.
                 dtb.PrimaryKey = {dtb.Columns(0), dtb.Columns(1)}
                 dtb.Rows.Add(1, 10, 5D)
                 Dim keys = Function() dtb.Rows.Cast(Of DataRow)().Select(Function(r) $"{r(0)}-{r(1)}:{r(2)}").OrderBy(Function(s) s)
                 gobjClass.mintKaisya = 1
                 ' Per-store pass over stores 1 to 2 and classes 10 to 20 of company 1: it adds
                 ' three rows, (1,10) stays at 5, and class 30 and company 2's class are left out.
                 gobjClass.FncClass_DataTable_Get(dtb, True, False, 1, 2, 10, 20)
                 Assert.Equal({"1-10:5", "1-20:0", "2-10:0", "2-20:0"}, keys())
                 ' All-stores pass over classes 0 to 9999: it adds 99999 rows for classes 10, 20
                 ' and 30 of company 1 and no per-store row, so store 1 still lacks class 30.
                 gobjClass.FncClass_DataTable_Get(dtb, False, True, 1, 2, 0, 9999)
                 Assert.Equal({"1-10:5", "1-20:0", "2-10:0", "2-20:0", "99999-10:0", "99999-20:0", "99999-30:0"}, keys())

                 Assert.Equal("駅前店", gFnc店舗名称取得(2))
                 Assert.Equal("", gFnc店舗名称取得(9))
                 Assert.Equal("魚", gFncクラス名称取得(30))
                 ' Class names follow gobjClass.mintKaisya, so class 10 under company 2 is 他社, not
                 ' 野菜.
                 gobjClass.mintKaisya = 2
                 Assert.Equal("他社", gFncクラス名称取得(10))
                 mcnnMate.Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub Extraction_ByStoreAndClass_InRanges_WithBudget_RunsAnewEachTime()
        OnUi(Sub()
                 Connect()
                 ' Of the nine sales, the last four are out of range: 11/30 and 12/16 by date,
                 ' then store 3, then class 30.
                 Sql("DELETE FROM urtzm; DELETE FROM yosan")
                 ' date, store, class, quantity, sales, cost; then budgets: date, store, class, amount.
                 Dim sales As New List(Of Decimal()) From {
                     ({20261201D, 1, 10, 2, 1000, 700}), ({20261215D, 1, 10, 1.5D, 300, 200}), ({20261210D, 1, 20, 1, 500, 300}),
                     ({20261210D, 2, 10, 3, 2000, 1500}), ({20261211D, 2, 20, 1, 100, 50}), ({20261130D, 1, 10, 9, 9000, 1}),
                     ({20261216D, 1, 10, 9, 9000, 1}), ({20261210D, 3, 10, 9, 9000, 1}), ({20261210D, 1, 30, 9, 9000, 1})}
                 ' In range are (1,10) 1200 and (1,15) 700, class 15 having no sale yet; the other
                 ' three budgets fall out by date, store or class.
                 Dim budgets = {({20261201, 1, 10, 1200}), ({20261205, 1, 15, 700}), ({20261130, 1, 10, 5000}), ({20261201, 3, 10, 5000}), ({20261201, 1, 30, 5000})}
                 For Each b In budgets
                     Sql("INSERT INTO yosan VALUES (@p0, @p1, @p2, @p3)", b(0), b(1), b(2), CDec(b(3)))
                 Next
                 With gFrm集計明細
                     .subPara_new()
                     .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
                     ' The date range with intGroup -1 only filters, as the expected rows carry no
                     ' date; stores and classes, with groups 0 and 1, give the GTENPO and GCLASS
                     ' keys.
                     .gPara基本(1) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 20261201, .lngTo = 20261215, .intGroup = -1}
                     .gPara基本(3) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 1, .lngTo = 2, .intGroup = 0}
                     .gPara基本(9) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 10, .lngTo = 20, .intGroup = 1}
                     .gPara明細(1).blnGetFlag = True : .gPara明細(2).blnGetFlag = True : .gPara明細(4).blnGetFlag = True
                     .gPara取得(51).blnGetFlag = True
                     .WindowState = FormWindowState.Minimized
                 End With
                 ' Uses the same bounds as the parameters; no lower store bound is needed since
                 ' every store code here is at least 1.
                 Dim inRange = Function(r As IList) CInt(r(0)) >= 20261201 AndAlso CInt(r(0)) <= 20261215 AndAlso CInt(r(1)) <= 2 AndAlso CInt(r(2)) >= 10 AndAlso CInt(r(2)) <= 20
                 For intRun = 1 To 2
                     ' Run 1 inserts every sale; run 2 inserts only the row added at the end of
                     ' run 1, so urtzm keeps run 1's rows and the sums grow by that one sale.
                     For Each s In sales.Skip(If(intRun = 1, 0, sales.Count - 1))
                         Sql("INSERT INTO urtzm (urdate, tenpo, class, kosu, urkei, dkei) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", CInt(s(0)), CInt(s(1)), CInt(s(2)), s(3), s(4), s(5))
                     Next
                     ' The sums the test works out: per store and class, sales and budget groups joined.
                     Dim expect = sales.Where(Function(s) inRange(s)).Select(Function(s) (CInt(s(1)), CInt(s(2)), s(3), s(5), s(4), 0D)).
                         Concat(budgets.Where(Function(b) inRange(b)).Select(Function(b) (b(1), b(2), 0D, 0D, 0D, CDec(b(3))))).
                         GroupBy(Function(x) (x.Item1, x.Item2)).
                         Select(Function(g) $"{g.Key.Item1}-{g.Key.Item2}:{g.Sum(Function(x) x.Item3):0.00}/{g.Sum(Function(x) x.Item4)}/{g.Sum(Function(x) x.Item5)}/{g.Sum(Function(x) x.Item6)}").
                         OrderBy(Function(x) x).ToList()
                     ' For (1,10) the expectation is quantity 2 + 1.5 = 3.50, cost 700 + 200 =
                     ' 900, sales 1000 + 300 = 1300 and budget 1200, giving
                     ' 1-10:3.50/900/1300/1200.
                     gFrm集計明細.ShowDialog()
                     Dim got = gFrm集計明細.gudtOutTable_1.Rows.Cast(Of DataRow)().Select(Function(r) $"{r("GTENPO")}-{r("GCLASS")}:{CDec(r("URIALL_KOSU")):0.00}/{CDec(r("URIALL_DKEI"))}/{CDec(r("URIALL_URKEI"))}/{CDec(r("YOS_T_URKEI"))}").OrderBy(Function(x) x).ToList()
                     Assert.Equal(expect, got)
                     ' Group (1,15) exists from its budget alone in run 1, with zero sales; in run
                     ' 2 the 12/12 sale of 1, 50 and 20 fills it.
                     Assert.Contains(If(intRun = 1, "1-15:0.00/0/0/700", "1-15:1.00/20/50/700"), got)
                     ' A second run sees a sale added for the budget-only group.
                     sales.Add({20261212D, 1, 15, 1, 50, 20})
                 Next
                 mcnnMate.Close()
             End Sub)
    End Sub

    <Fact>
    Public Sub Extraction_GivesItsDatabaseErrorToTheCaller()
        OnUi(Sub()
                 NewProgram()
                 ' Port 1 with a 3-second timeout gives a connection that fails quickly.
                 gFrm集計明細.gcnnMate = New NpgsqlConnection("Host=127.0.0.1;Port=1;Database=x;Username=postgres;Timeout=3")
                 ' ThrowsAny accepts NpgsqlException or a subclass; the error leaves ShowDialog
                 ' and the form is not left visible.
                 Assert.ThrowsAny(Of NpgsqlException)(Function() gFrm集計明細.ShowDialog())
                 Assert.False(gFrm集計明細.Visible)
             End Sub)
    End Sub

    ''' <summary>
    ''' Months from 2026/12/15 (month end), stores 1–2, classes 10–20, per store and all stores. Rows
    ''' in order (1,10) (1,20) (2,10) (2,20) (99999,10) (99999,20); YOSAN then YOSAN_1 per ratio type.
    ''' </summary>
    <Theory>
    <InlineData(1, "300,200,500,0,800,200", "300,0,0,0,300,0")>
    <InlineData(2, "800,0,0,0,800,0", "0,0,600,0,600,0")>
    <InlineData(3, "1500,1500,2000,2000,3500,3500", "400,400,0,0,400,400")>
    <InlineData(4, "1200,0,0,500,1200,500", "0,0,0,0,0,0")>
    Public Sub PrintRun_EachRatioType_GivesItsYosan(ByVal intRitu As Integer, ByVal strYosan As String, ByVal strYosan1 As String)
        OnUi(Sub()
                 Dim frm = Connect()
                 Sql("DELETE FROM urtzm; DELETE FROM yosan; DELETE FROM tenpo; DELETE FROM classmf")
                 Sql("INSERT INTO tenpo VALUES (1, '本店'), (2, '駅前店'), (3, '郊外店'); INSERT INTO classmf VALUES (1, 10, '野菜'), (1, 20, '果物'), (1, 30, '魚')")
                 ' In range (12/01 to 12/15) are 1000, 500 and 2000; November 2026 gives 400 at
                 ' (1,10); the 2025 rows feed the prior year; 12/16, store 3 and class 30 fall
                 ' out.
                 Sql("INSERT INTO urtzm (urdate, tenpo, class, kosu, urkei, dkei) VALUES (20261210, 1, 10, 2, 1000, 700), (20261205, 1, 20, 1, 500, 300), " &
                     "(20261211, 2, 10, 3, 2000, 1500), (20261120, 1, 10, 1, 400, 100), (20251203, 1, 10, 1, 800, 500), (20251110, 2, 10, 1, 600, 0), " &
                     "(20261216, 1, 10, 9, 9999, 0), (20261210, 3, 10, 1, 7000, 0), (20261210, 1, 30, 1, 7000, 0)")
                 ' Only (1,10) 1200 and (2,20) 500 are in range, both dated in December, so period
                 ' 1's budget stays 0.
                 Sql("INSERT INTO yosan VALUES (20261201, 1, 10, 1200), (20261201, 2, 20, 500), (20261201, 3, 10, 900)")
                 Invoke(frm, "subMainDataTable_Set") : Invoke(frm, "subTenpoDataTable_Set")
                 gudt項目Data(0).mintFlag = 2 : gudt項目Data(1).mintFlag = 1 : gudt項目Data(3).mintFlag = 1 : gudt項目Data(12).mintFlag = 1
                 ' Calendar months (closing 0) with the third period radio chosen below, so period
                 ' 0 is 12/01 to 12/15 and period 1 is November.
                 gint期首 = 4 : gint締日 = 0 : gintIni週開始曜日 = 0
                 With gFrmプリント範囲
                     .txt店舗From.Text = "1" : .txt店舗To.Text = "2" : .txt日付From.Text = "2026/12/15"
                     .txtクラスFrom.Text = "10" : .txtクラスTo.Text = "20"
                     .chk1_1.Checked = True : .chk1_2.Checked = True
                     For Each r In {.rbn2_1, .rbn2_2, .rbn2_3, .rbn2_4} : r.Checked = r Is .rbn2_3 : Next
                     Dim rbn3 = {.rbn3_1, .rbn3_2, .rbn3_3, .rbn3_4}
                     ' Only the radio of the ratio type under test is checked. For (1,10), type
                     ' 1's base is sales less cost (1000 − 700 = 300), type 2 the prior year's
                     ' 800, type 3 the store total 1000 + 500 = 1500, and type 4 the budget 1200.
                     For Each r In rbn3 : r.Checked = r Is rbn3(intRitu - 1) : Next
                 End With
                 Assert.True(CBool(Invoke(frm, "fnc実行条件チェック")))
                 ' Run from a modal window, as the dialog's keys run it: each of the 13 or 26 extractions opens and ends.
                 Dim host As New Form, err As Exception = Nothing
                 ' BeginInvoke posts the run so it starts inside host's modal loop; an exception
                 ' is kept, host is closed either way, and the error is rethrown once ShowDialog
                 ' returns.
                 AddHandler host.Shown, Sub() host.BeginInvoke(New MethodInvoker(Sub()
                                                                                    Try
                                                                                        Invoke(frm, "subプリント実行処理")
                                                                                    Catch ex As Exception
                                                                                        err = ex
                                                                                    End Try
                                                                                    host.Close()
                                                                                End Sub))
                 Answering(Sub(f) If Not TypeOf f Is Frm集計明細 AndAlso f IsNot host Then f.Close(), Sub() host.ShowDialog())
                 If err IsNot Nothing Then Throw err
                 Dim col = Function(name As String) String.Join(",", gdtbMain.Rows.Cast(Of DataRow)().Select(Function(r) CDec(r(name)).ToString("0")))
                 ' Rows come as stores 1 and 2, then 99999, each with classes 10 and 20; (2,20) is
                 ' kept with zeros though it has no sale.
                 Assert.Equal("1,1,2,2,99999,99999", col("TENPO"))
                 Assert.Equal("10,20,10,20,10,20", col("CLASS"))
                 Assert.Equal("1000,500,2000,0,3000,500", col("URKEI"))
                 Assert.Equal("400,0,0,0,400,0", col("URKEI_1"))
                 Assert.Equal(strYosan, col("YOSAN"))
                 Assert.Equal(strYosan1, col("YOSAN_1"))
                 mcnnMate.Close()
             End Sub)
    End Sub

End Class
