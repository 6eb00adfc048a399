Imports System.Reflection
Imports PdfSharp.Pdf.IO

''' <summary>The report RptMT2203_Out on a gdtbMain filled here, and mFrmRptPrint's three outputs.</summary>
Public Class ReportTests

    ''' <summary>Fresh globals with the screen definition and the two tables as Load makes them.</summary>
    Private Shared Sub subReady(ByVal intRitu As Integer, ByVal intSuii As Integer)
        ' Builds fresh globals and a connection, then runs the form's private setup methods in
        ' Load's order: screen definition, main table, store table. The form is disposed, and only
        ' the globals it filled remain.
        OpenDb()
        gstrAPL_PATH = AppDir
        Using frm As New mFrmMT2203
            For Each strSub In {"subXml_画面定義_Read", "subMainDataTable_Set", "subTenpoDataTable_Set"}
                GetType(mFrmMT2203).GetMethod(strSub, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            Next
        End Using
        gFrmプリント範囲.gudt項目Data = gudt項目Data
        gcntFP = gFrmプリント範囲.CntFP
        gHeaderTitle = "クラス別売上推移表"
        ' Ratio and period types come from the caller; the remaining flags start at 0, so page
        ' numbers count per store unless a test sets gintIniTotalPage.
        gintRituType = intRitu
        gint推移Type = intSuii
        gintRbnFlag1 = 0
        gintIniTotalPage = 0
    End Sub

    ''' <summary>A class row with the same quantity, amount and ratio base in all 13 periods.</summary>
    Private Shared Sub subRow(ByVal intTenpo As Integer, ByVal intClass As Integer, ByVal decKosu As Decimal, ByVal decUrkei As Decimal, ByVal decYosan As Decimal)
        Dim row = gdtbMain.NewRow()
        row("TENPO") = intTenpo
        row("CLASS") = intClass
        ' Suffix "" is period 0 and _1 to _12 are the other twelve, all set alike.
        For Each strSuf In {"", "_1", "_2", "_3", "_4", "_5", "_6", "_7", "_8", "_9", "_10", "_11", "_12"}
            row("KOSU" & strSuf) = decKosu
            row("URKEI" & strSuf) = decUrkei
            row("YOSAN" & strSuf) = decYosan
        Next
        gdtbMain.Rows.Add(row)
    End Sub

    ''' <summary>Store 1: 14 classes (two pages); store 2: one class without a base; the all-stores row 99999.</summary>
    Private Shared Sub subThreeStores()
        ' Store 1 gets 2 + 12 = 14 classes, enough for two pages; the all-stores rows hold the
        ' sums, e.g. class 10 sales 1200 + 500 = 1700.
        subRow(1, 10, 2, 1200, 1000)
        subRow(1, 20, 3, 1800, 3000)
        For intClass = 31 To 42
            subRow(1, intClass, 0, 0, 0)
        Next
        subRow(2, 10, 1, 500, 0)
        subRow(99999, 10, 3, 1700, 1000)
        subRow(99999, 20, 3, 1800, 3000)
    End Sub

    Private Shared Function fncRun() As RptMT2203_Out
        Dim rpt As New RptMT2203_Out
        rpt.Run()
        Return rpt
    End Function

    ''' <summary>The texts printed by the control strName, page by page.</summary>
    Private Shared Function fncTexts(ByVal rpt As RptMT2203_Out, ByVal strName As String) As String()
        ' Gathers items of all pages in print order, so the n-th text is the n-th time the control
        ' printed.
        Return rpt.Document.Pages.SelectMany(Function(p) p.Items).Where(Function(i) i.Name = strName).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub StoreFooters_SumTheirStore_RateFromTheSums_AndTheAllStoresRowIsNamed()
        OnUi(Sub()
                 subReady(4, 3)
                 subThreeStores()
                 Dim rpt = fncRun()
                 ' Footer sums per store: quantity 2 + 3 + 0 = 5 and sales 1200 + 1800 = 3000; all
                 ' stores 3 + 3 = 6 and 1700 + 1800 = 3500.
                 Assert.Equal({"5", "1", "6"}, fncTexts(rpt, "txtTENPO_KOSU_12"))
                 Assert.Equal({"3,000", "500", "3,500"}, fncTexts(rpt, "txtTENPO_URKEI"))
                 ' Budget ratio: sales over base, blank where the base is 0.
                 Assert.Equal({"75.00%", "", "87.50%"}, fncTexts(rpt, "txtTENPO_TASSEI_12"))
                 ' A new page per store, the second store page repeating the heading.
                 Assert.Equal(4, rpt.Document.Pages.Count)
                 Assert.Equal({"1", "2", "1", "1"}, fncTexts(rpt, "txtPage"))
                 Assert.Equal({"2", "2", "1", "1"}, fncTexts(rpt, "txtTotalPage"))
                 ' The all-stores row: named 店舗合計, its code hidden in heading and footer.
                 Assert.Equal({"1", "1", "2"}, fncTexts(rpt, "lblH_TENPO_CD"))
                 Assert.Equal({"1", "2"}, fncTexts(rpt, "txtTENPO_CD"))
                 Assert.Equal("店舗合計", fncTexts(rpt, "lblH_TENPO_NM").Last())
                 Assert.Equal("店舗合計", fncTexts(rpt, "txtTENPO_NM").Last())
             End Sub)
    End Sub

    <Fact>
    Public Sub FiscalYear_HidesPeriod12_AndTheTotalPageOptionCountsOverTheReport()
        OnUi(Sub()
                 subReady(4, 4)
                 ' With the total-page option, txtPage prints nothing and txtTotalPage runs 1 to 4
                 ' over the whole report.
                 gintIniTotalPage = 1
                 subThreeStores()
                 Dim rpt = fncRun()
                 For Each strName In {"lblH1", "lblH1S", "txtKOSU_12", "txtURKEI_12", "txtTASSEI_12", "txtTENPO_KOSU_12", "txtTENPO_URKEI_12", "txtTENPO_TASSEI_12", "txtPage"}
                     Assert.Empty(fncTexts(rpt, strName))
                 Next
                 ' The fiscal-year type empties every period-12 control, while period 11 still
                 ' carries the footer sums.
                 Assert.Equal({"5", "1", "6"}, fncTexts(rpt, "txtTENPO_KOSU_11"))
                 Assert.Equal({"1", "2", "3", "4"}, fncTexts(rpt, "txtTotalPage"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ShareRatio_RatesTheStoreFooterOnTheStoreTotals()
        OnUi(Sub()
                 subReady(3, 3)
                 subThreeStores()
                 ' Store totals for the share base are 6000 for store 1 and 7000 for all stores in
                 ' every period; store 2 gets no row.
                 For Each objTotal In {New Object() {1, 6000D}, New Object() {99999, 7000D}}
                     Dim row = gdtbTenpo.NewRow()
                     row("TENPO") = objTotal(0)
                     For Each strSuf In {"", "_1", "_2", "_3", "_4", "_5", "_6", "_7", "_8", "_9", "_10", "_11", "_12"}
                         row("TOTAL" & strSuf) = objTotal(1)
                     Next
                     gdtbTenpo.Rows.Add(row)
                 Next
                 Dim rpt = fncRun()
                 ' Store 2 has no total, so its base is 0 and its rate blank.
                 Assert.Equal({"50.00%", "", "50.00%"}, fncTexts(rpt, "txtTENPO_TASSEI"))
                 ' 3000 / 6000 and 3500 / 7000 both give 50.00%, in period 0 and period 12 alike.
                 Assert.Equal({"50.00%", "", "50.00%"}, fncTexts(rpt, "txtTENPO_TASSEI_12"))
             End Sub)
    End Sub

    ''' <summary>Opens mFrmRptPrint as F5, F6 and F7 do; answer gets the form when it waits for the user.</summary>
    Private Shared Sub subPrintForm(ByVal intType As Integer, ByVal answer As Action(Of Form))
        ' In the tests below, type 1 views, 2 prints and 3 writes a PDF; answer handles every
        ' modal window, including the viewer.
        gintPrintType = intType
        Answering(answer, Sub() Call New mFrmRptPrint().ShowDialog())
    End Sub

    <Fact>
    Public Sub RptPrint_Pdf_WritesEveryPage_AndTheSequenceRunsFrom999To1()
        OnUi(Sub()
                 subReady(4, 3)
                 subThreeStores()
                 ' Starting the sequence at 999 shows it wraps: after one run mintPrintSEQ_999 is
                 ' 1.
                 Sql("UPDATE prtseq SET seq_no = 999 WHERE pgmid = 'MT2203'")
                 ' A unique temp path, so the page count read back belongs to this run.
                 gobjCommDB.mstrCSV_Write_File_Name = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".PDF")
                 subPrintForm(3, Sub(f) If Not TypeOf f Is mFrmRptPrint Then f.Close())
                 Assert.Equal(1, gobjCommDB.mintPrintSEQ_999)
                 Assert.Equal(4, PdfReader.Open(gobjCommDB.mstrCSV_Write_File_Name, PdfDocumentOpenMode.Import).PageCount)
                 File.Delete(gobjCommDB.mstrCSV_Write_File_Name)
             End Sub)
    End Sub

    <Fact>
    Public Sub RptPrint_Print_SpoolsEveryPageOnTheSettingsPrinter_WithoutOneInTheDefinition()
        OnUi(Sub()
                 subReady(4, 3)
                 subThreeStores()
                 ' With no printer in the definition the settings printer TESTPRN is used; its
                 ' spool folder is removed first, so only this run's four PNGs are counted.
                 gstrPrinterNm = ""
                 gstrIniプリンター = "TESTPRN"
                 Dim strSpool = Path.Combine(AppDir, "SPOOL", "TESTPRN")
                 If Directory.Exists(strSpool) Then Directory.Delete(strSpool, True)
                 subPrintForm(2, Sub(f) If Not TypeOf f Is mFrmRptPrint Then f.Close())
                 Assert.Equal(4, Directory.GetFiles(strSpool, "*.png").Length)
                 Directory.Delete(strSpool, True)
             End Sub)
    End Sub

    <Fact>
    Public Sub RptPrint_View_ShowsTheReportUntilClosed()
        OnUi(Sub()
                 subReady(4, 3)
                 subThreeStores()
                 ' The value -1 stays if the viewer never opens, failing the check.
                 Dim intPages = -1
                 subPrintForm(1, Sub(f)
                                     intPages = f.Controls.OfType(Of DataDynamics.ActiveReports.Viewer)().Single().Document.Pages.Count
                                     f.Close()
                                 End Sub)
                 Assert.Equal(4, intPages)
             End Sub)
    End Sub

End Class
