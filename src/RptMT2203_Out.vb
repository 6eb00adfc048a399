Option Strict Off
Option Explicit On
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' Prints a store-by-class report of quantity, sales, budget and achievement rate across twelve
''' numbered periods plus an overall column, taking rows one at a time from the shared table
''' gdtbMain. The constructor loads the layout and binds sections and controls by position.
''' DataInitialize then fills the header and search-condition labels and registers field names
''' before the first FetchData. FetchData turns each row into formatted fields and per-row rates,
''' Detail_Format shades and bookmarks the printed row, and GrpFTENPO_Format recomputes rates from
''' the store footer's text. Most inputs are module-level globals and print-range form values that
''' must be set before the report runs.
''' </summary>
Public Class RptMT2203_Out
    Inherits ActiveReport
    ''' <summary>
    ''' Index of the next gdtbMain row; only FetchData advances it.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Shading counter for detail rows. It is reset to 0 in DataInitialize and after each store
    ''' footer.
    ''' </summary>
    Private i As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' The row count is read once, when the report object is constructed. gdtbMain must already be
    ''' filled by then. FetchData stops at this count, so rows added to the table later are never
    ''' printed, and an empty table ends the report on the first fetch.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    ''' <summary>
    ''' The row most recently fetched from gdtbMain; each FetchData call replaces it.
    ''' </summary>
    Private mRow_Main As DataRow
    ''' <summary>
    ''' The sections are cleared first and then reassigned by InitializeReport. Because they are
    ''' WithEvents fields, the Handles clauses on Detail.Format and GrpFTENPO.Format only attach
    ''' once InitializeReport stores the loaded sections into them.
    ''' </summary>
    Public Sub New()
        ' The base ActiveReport constructor runs before anything else, so the section fields below
        ' exist as members but are not yet attached to a loaded layout.
        MyBase.New()
        ' Each section field is set to Nothing before InitializeReport assigns the loaded section,
        ' so no handler is attached to a stale section object.
        Me.ReportHeader = Nothing
        Me.PageHeader = Nothing
        Me.GrpHead = Nothing
        Me.GrpHTENPO = Nothing
        Me.Detail = Nothing
        Me.GrpFTENPO = Nothing
        Me.GroupFooter1 = Nothing
        Me.PageFooter = Nothing
        Me.ReportFooter = Nothing
        ' Any failure in InitializeReport, such as a missing resource or a failed cast, propagates
        ' out of New, and no report object is produced.
        Me.InitializeReport()
    End Sub
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    ''' <summary>
    ''' PageHeader is the only section field declared Public, so code outside this class can reach
    ''' it; the other sections are reachable only from inside the report.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader
    ''' <summary>
    ''' Detail_Format is attached through this WithEvents field, so the shading and bookmark logic
    ''' depends on InitializeReport assigning the loaded Detail section here.
    ''' </summary>
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    ''' <summary>
    ''' GrpFTENPO_Format is attached through this field; it recomputes the footer rates each time
    ''' this section is formatted.
    ''' </summary>
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    ''' <summary>
    ''' The report footer and its TOTAL boxes are bound, but DataInitialize sets this section
    ''' invisible for every run.
    ''' </summary>
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    Private lblH13S As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' txtHead is the only TextBox among GrpHead positions 0 to 20; all the others there are
    ''' labels.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' txtPage and Label5 are hidden together when gintIniTotalPage is 1, leaving only the
    ''' total-page box and Label6 in view.
    ''' </summary>
    Private txtPage As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Its SummaryRunning is switched to All only when gintIniTotalPage is 1; otherwise the setting
    ''' from the layout file stays in force.
    ''' </summary>
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' FetchData hides this label for the 99999 total row. Hiding does not change its Text, which
    ''' GrpFTENPO_Format still reads with CInt under rate type 3.
    ''' </summary>
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Detail_Format copies this label's Text into each bookmark, between the store code and the
    ''' class part.
    ''' </summary>
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lbl1 to lbl10 are the name labels of ten condition slots. Sub検索条件設定 fills slot n from row n
    ''' of the POSY-sorted condition table.
    ''' </summary>
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Each Kara label is the separator between a slot's From and To text, and it is made visible
    ''' only when that slot's TOFLAG is 1.
    ''' </summary>
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' From labels always receive the condition's FROM text once their slot is used, even when that
    ''' text is empty.
    ''' </summary>
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' lbl11 is made visible and filled only when radio entry 2 is enabled, in sub検索条件設定処理.
    ''' </summary>
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' The S labels receive the end bound of each period; the plain lblH labels receive the start
    ''' bound.
    ''' </summary>
    Private lblH5S As DataDynamics.ActiveReports.Label
    Private lblH1S As DataDynamics.ActiveReports.Label
    Private lblH2S As DataDynamics.ActiveReports.Label
    Private lblH3S As DataDynamics.ActiveReports.Label
    Private lblH12S As DataDynamics.ActiveReports.Label
    Private lblH11S As DataDynamics.ActiveReports.Label
    Private lblH10S As DataDynamics.ActiveReports.Label
    Private lblH9S As DataDynamics.ActiveReports.Label
    Private lblH8S As DataDynamics.ActiveReports.Label
    Private lblH7S As DataDynamics.ActiveReports.Label
    Private lblH6S As DataDynamics.ActiveReports.Label
    Private lblH4S As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lbl13 is made visible and filled only when radio entry 3 is enabled, with the rate-option
    ''' name chosen by gintRituType.
    ''' </summary>
    Private lbl13 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' txtKOSU_12, txtURKEI_12 and txtTASSEI_12 are hidden together when 推移 type is 4, together
    ''' with the header labels over them.
    ''' </summary>
    Private txtKOSU_12 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_11 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_12 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' txtBUMON_CD and txtBUMON_NM are read back in Detail_Format to build the class half of each
    ''' bookmark.
    ''' </summary>
    Private txtBUMON_CD As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_NM As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_KEY As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Detail_Format reads this box's Text as the store part of the bookmark, so its shown text
    ''' becomes the bookmark label.
    ''' </summary>
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_10 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_9 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_8 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_7 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_6 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_5 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_4 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_3 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_2 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtKOSU_1 As DataDynamics.ActiveReports.TextBox
    Private txtURKEI_1 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' txtKOSU and txtURKEI show the whole-range values; the matching rate box is txtTASSEI.
    ''' </summary>
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtURKEI As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' The detail rate boxes show the TASSEI fields that FetchData computes; nothing later in the
    ''' class recalculates them.
    ''' </summary>
    Private txtTASSEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtTASSEI As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private TextBox7 As DataDynamics.ActiveReports.TextBox
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private TextBox9 As DataDynamics.ActiveReports.TextBox
    Private TextBox10 As DataDynamics.ActiveReports.TextBox
    Private TextBox11 As DataDynamics.ActiveReports.TextBox
    Private TextBox12 As DataDynamics.ActiveReports.TextBox
    Private TextBox13 As DataDynamics.ActiveReports.TextBox
    Private TextBox14 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Store-footer boxes. GrpFTENPO_Format parses only the URKEI and YOSAN boxes with CDec; the
    ''' KOSU boxes are not read by this class's code.
    ''' </summary>
    Private txtTENPO_KOSU_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_8 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URKEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU_7 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Every footer TASSEI box has its Text overwritten in GrpFTENPO_Format, so any value the
    ''' layout would put there is replaced.
    ''' </summary>
    Private txtTENPO_TASSEI_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI_8 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TASSEI As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' FetchData hides this box for the 99999 row and shows it again for any other store.
    ''' </summary>
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Under rate type 3 these budget boxes are overwritten from gdecTotal; under other rate types
    ''' they keep the text the layout gives them.
    ''' </summary>
    Private txtTENPO_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_1 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_2 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_3 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_4 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_6 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_5 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_9 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_11 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_12 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_10 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_7 As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_8 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' These report-footer totals never appear in output, because DataInitialize hides their
    ''' section.
    ''' </summary>
    Private txtTOTAL_URIAGE_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ARA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ARAKIN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_ARARI_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_P_TANKA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_K_TANKA As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_NEBIK As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KINGAKU_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KYAKU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KYAKU_KYAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_K_POINT As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Every control reference below is taken by position from the layout loaded out of the
    ''' embedded resource "MT2203.RptMT2203_Out.rpx". If controls in that layout are reordered,
    ''' added or deleted, these casts either throw InvalidCastException or quietly bind a field to
    ''' the wrong control. The section names passed to Sections must also match the layout exactly.
    ''' </summary>
    Public Sub InitializeReport()
        ' Me.GetType tells LoadLayout which assembly holds the resource, so the rpx must be
        ' embedded in the same assembly as this class under exactly this name.
        Me.LoadLayout(Me.GetType, "MT2203.RptMT2203_Out.rpx")
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        ' Assigning Detail here is what lets Handles Detail.Format fire; left as Nothing, rows
        ' would print without shading or bookmarks.
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        ' Likewise, the store-footer rate recalculation only runs once this assignment has
        ' attached GrpFTENPO_Format.
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Sections are all bound before any control, because the control lookups below go through
        ' these section fields.
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' GrpHead controls occupy positions 0 to 92 in the layout.
        Me.lblH13S = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        ' Position 19 must be a TextBox; if a Label sat there, this cast would throw
        ' InvalidCastException.
        Me.txtHead = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.TextBox)
        ' txtPage and txtTotalPage sit at positions 27 and 28, the two boxes DataInitialize
        ' changes when gintIniTotalPage is 1.
        Me.txtPage = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.TextBox)
        ' Label5 and Label6 at positions 29 and 30 are the labels beside the page boxes that
        ' DataInitialize hides or moves.
        Me.Label5 = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        ' The store code and name labels sit at 33 and 34, just ahead of the condition-slot block.
        Me.lblH_TENPO_CD = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        ' Positions 35 to 74 hold the condition-slot labels. Their order follows the layout file,
        ' not the slot numbers.
        Me.lbl1 = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        ' Position 43 holds lbl4Kara and 44 holds lbl3Kara, the reverse of the slot order.
        ' Swapping these two lines would put the wrong separator in each slot.
        Me.lbl4Kara = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        ' Positions 49 to 52 run lbl3From, lbl4From, lbl3To, lbl4To, so the From and To labels of
        ' slots 3 and 4 are interleaved.
        Me.lbl3From = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        ' Slots 9 and 10 are interleaved again, and lbl10Kara comes last at position 74, after
        ' both To labels.
        Me.lbl9 = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        ' LineHead at 75 is followed by lbl12, lbl11 and two more lines before the end-bound
        ' labels begin.
        Me.LineHead = CType(Me.GrpHead.Controls(75), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(76), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(77), DataDynamics.ActiveReports.Label)
        Me.Line11 = CType(Me.GrpHead.Controls(78), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.GrpHead.Controls(79), DataDynamics.ActiveReports.Line)
        ' The end-bound labels run from lblH5S at 80 to lblH4S at 91, and lblH13S alone sits at
        ' position 0.
        Me.lblH5S = CType(Me.GrpHead.Controls(80), DataDynamics.ActiveReports.Label)
        Me.lblH1S = CType(Me.GrpHead.Controls(81), DataDynamics.ActiveReports.Label)
        Me.lblH2S = CType(Me.GrpHead.Controls(82), DataDynamics.ActiveReports.Label)
        Me.lblH3S = CType(Me.GrpHead.Controls(83), DataDynamics.ActiveReports.Label)
        Me.lblH12S = CType(Me.GrpHead.Controls(84), DataDynamics.ActiveReports.Label)
        Me.lblH11S = CType(Me.GrpHead.Controls(85), DataDynamics.ActiveReports.Label)
        Me.lblH10S = CType(Me.GrpHead.Controls(86), DataDynamics.ActiveReports.Label)
        Me.lblH9S = CType(Me.GrpHead.Controls(87), DataDynamics.ActiveReports.Label)
        Me.lblH8S = CType(Me.GrpHead.Controls(88), DataDynamics.ActiveReports.Label)
        Me.lblH7S = CType(Me.GrpHead.Controls(89), DataDynamics.ActiveReports.Label)
        Me.lblH6S = CType(Me.GrpHead.Controls(90), DataDynamics.ActiveReports.Label)
        Me.lblH4S = CType(Me.GrpHead.Controls(91), DataDynamics.ActiveReports.Label)
        ' lbl13 at 92 is the highest GrpHead index bound, so GrpHead must hold at least 93
        ' controls.
        Me.lbl13 = CType(Me.GrpHead.Controls(92), DataDynamics.ActiveReports.Label)
        ' Detail controls occupy positions 0 to 56 in the layout.
        Me.txtKOSU_12 = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_11 = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_11 = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_12 = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        ' The class code and name boxes are Detail positions 4 and 5, between the period-12 boxes
        ' and the key boxes.
        Me.txtBUMON_CD = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_NM = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_KEY = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_KEY = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        ' txtTENPO_KEY is Detail position 8, right after the two key boxes at 6 and 7.
        Me.txtTENPO_KEY = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_10 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_9 = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_10 = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_9 = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_6 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_8 = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_7 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_7 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_8 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_6 = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_4 = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_5 = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_5 = CType(Me.Detail.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_4 = CType(Me.Detail.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_3 = CType(Me.Detail.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_3 = CType(Me.Detail.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_2 = CType(Me.Detail.Controls(25), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_2 = CType(Me.Detail.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU_1 = CType(Me.Detail.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI_1 = CType(Me.Detail.Controls(28), DataDynamics.ActiveReports.TextBox)
        ' Positions 29 and 30 hold the whole-range quantity and sales boxes, after period 1 at 27
        ' and 28.
        Me.txtKOSU = CType(Me.Detail.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI = CType(Me.Detail.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_12 = CType(Me.Detail.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_11 = CType(Me.Detail.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_9 = CType(Me.Detail.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_10 = CType(Me.Detail.Controls(34), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_6 = CType(Me.Detail.Controls(35), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_7 = CType(Me.Detail.Controls(36), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_8 = CType(Me.Detail.Controls(37), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_4 = CType(Me.Detail.Controls(38), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_5 = CType(Me.Detail.Controls(39), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_3 = CType(Me.Detail.Controls(40), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_2 = CType(Me.Detail.Controls(41), DataDynamics.ActiveReports.TextBox)
        Me.txtTASSEI_1 = CType(Me.Detail.Controls(42), DataDynamics.ActiveReports.TextBox)
        ' txtTASSEI at 43 ends the rate block, which starts at position 31.
        Me.txtTASSEI = CType(Me.Detail.Controls(43), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.Detail.Controls(44), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Me.Detail.Controls(45), DataDynamics.ActiveReports.TextBox)
        Me.TextBox4 = CType(Me.Detail.Controls(46), DataDynamics.ActiveReports.TextBox)
        Me.TextBox5 = CType(Me.Detail.Controls(47), DataDynamics.ActiveReports.TextBox)
        Me.TextBox6 = CType(Me.Detail.Controls(48), DataDynamics.ActiveReports.TextBox)
        Me.TextBox7 = CType(Me.Detail.Controls(49), DataDynamics.ActiveReports.TextBox)
        Me.TextBox8 = CType(Me.Detail.Controls(50), DataDynamics.ActiveReports.TextBox)
        Me.TextBox9 = CType(Me.Detail.Controls(51), DataDynamics.ActiveReports.TextBox)
        Me.TextBox10 = CType(Me.Detail.Controls(52), DataDynamics.ActiveReports.TextBox)
        Me.TextBox11 = CType(Me.Detail.Controls(53), DataDynamics.ActiveReports.TextBox)
        Me.TextBox12 = CType(Me.Detail.Controls(54), DataDynamics.ActiveReports.TextBox)
        Me.TextBox13 = CType(Me.Detail.Controls(55), DataDynamics.ActiveReports.TextBox)
        Me.TextBox14 = CType(Me.Detail.Controls(56), DataDynamics.ActiveReports.TextBox)
        ' Store-footer controls occupy positions 0 to 55 in the layout.
        Me.txtTENPO_KOSU_2 = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' Footer positions 0 to 25 mix KOSU and URKEI boxes in an irregular period order, so each
        ' line's index must match the layout exactly.
        Me.txtTENPO_KOSU = CType(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI = CType(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_1 = CType(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_1 = CType(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_2 = CType(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_3 = CType(Me.GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_3 = CType(Me.GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_4 = CType(Me.GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_4 = CType(Me.GrpFTENPO.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_6 = CType(Me.GrpFTENPO.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_5 = CType(Me.GrpFTENPO.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_5 = CType(Me.GrpFTENPO.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_6 = CType(Me.GrpFTENPO.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_9 = CType(Me.GrpFTENPO.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_12 = CType(Me.GrpFTENPO.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_11 = CType(Me.GrpFTENPO.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_11 = CType(Me.GrpFTENPO.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_12 = CType(Me.GrpFTENPO.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_10 = CType(Me.GrpFTENPO.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_10 = CType(Me.GrpFTENPO.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_9 = CType(Me.GrpFTENPO.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_7 = CType(Me.GrpFTENPO.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_8 = CType(Me.GrpFTENPO.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_URKEI_8 = CType(Me.GrpFTENPO.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU_7 = CType(Me.GrpFTENPO.Controls(25), DataDynamics.ActiveReports.TextBox)
        ' Footer rate boxes occupy 26 to 38. Their period order is also irregular, for example _6
        ' at 30 before _5 at 31.
        Me.txtTENPO_TASSEI_1 = CType(Me.GrpFTENPO.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_2 = CType(Me.GrpFTENPO.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_3 = CType(Me.GrpFTENPO.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_4 = CType(Me.GrpFTENPO.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_6 = CType(Me.GrpFTENPO.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_5 = CType(Me.GrpFTENPO.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_9 = CType(Me.GrpFTENPO.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_11 = CType(Me.GrpFTENPO.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_12 = CType(Me.GrpFTENPO.Controls(34), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_10 = CType(Me.GrpFTENPO.Controls(35), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_7 = CType(Me.GrpFTENPO.Controls(36), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI_8 = CType(Me.GrpFTENPO.Controls(37), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TASSEI = CType(Me.GrpFTENPO.Controls(38), DataDynamics.ActiveReports.TextBox)
        ' The store code and name boxes sit at footer positions 39 and 40, followed by TextBox1
        ' and Line2.
        Me.txtTENPO_CD = CType(Me.GrpFTENPO.Controls(39), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_NM = CType(Me.GrpFTENPO.Controls(40), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(Me.GrpFTENPO.Controls(41), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(Me.GrpFTENPO.Controls(42), DataDynamics.ActiveReports.Line)
        ' Footer budget boxes take positions 43 to 55, so GrpFTENPO needs at least 56 controls.
        Me.txtTENPO_YOSAN = CType(Me.GrpFTENPO.Controls(43), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_1 = CType(Me.GrpFTENPO.Controls(44), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_2 = CType(Me.GrpFTENPO.Controls(45), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_3 = CType(Me.GrpFTENPO.Controls(46), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_4 = CType(Me.GrpFTENPO.Controls(47), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_6 = CType(Me.GrpFTENPO.Controls(48), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_5 = CType(Me.GrpFTENPO.Controls(49), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_9 = CType(Me.GrpFTENPO.Controls(50), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_11 = CType(Me.GrpFTENPO.Controls(51), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_12 = CType(Me.GrpFTENPO.Controls(52), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_10 = CType(Me.GrpFTENPO.Controls(53), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_7 = CType(Me.GrpFTENPO.Controls(54), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_8 = CType(Me.GrpFTENPO.Controls(55), DataDynamics.ActiveReports.TextBox)
        ' Report-footer controls occupy positions 0 to 16; the section itself is hidden in
        ' DataInitialize.
        Me.txtTOTAL_URIAGE_YOSAN = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' Report-footer boxes are bound even though the section is hidden, so positions 0 to 16
        ' must still exist with these types.
        Me.txtTOTAL_ARARI_YOSAN = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_ARA = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_ARAKIN = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_ARARI_ZENNEN = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_P_TANKA = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_K_TANKA = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_NEBIK = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_ZENNEN = CType(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KINGAKU_KINGAKU = CType(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KYAKU_ZENNEN = CType(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KYAKU_KYAKU = CType(Me.ReportFooter.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU_K_POINT = CType(Me.ReportFooter.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU_ZENNEN = CType(Me.ReportFooter.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU_KOSU = CType(Me.ReportFooter.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = CType(Me.ReportFooter.Controls(15), DataDynamics.ActiveReports.Label)
        ' Line4 at 16 is the last control bound, so the report footer needs at least 17 controls
        ' or this line throws.
        Me.Line4 = CType(Me.ReportFooter.Controls(16), DataDynamics.ActiveReports.Line)
    End Sub

    ''' <summary>
    ''' Runs once before the first FetchData. The search-condition labels and column headers are
    ''' filled here, before any record is formatted. Every field name that FetchData assigns must be
    ''' added to Fields in this method first.
    ''' </summary>
    Private Sub RptMT2203_Out_DataInitialize(sender As Object, e As EventArgs) Handles Me.DataInitialize

        ' When gintIniTotalPage is 1, the page-number box and Label5 are hidden and Label6 is
        ' moved to the left edge position 9.66. txtTotalPage then runs its summary over the whole
        ' report instead of restarting per group.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66F
            Me.txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' Conditions are collected and printed before the header labels are set, and both finish
        ' before FetchData is first called.
        Call sub検索条件設定処理()
        ' Header labels are filled once per run, so the same period bounds print on every page.
        Call subヘッダー項目設定処理()
        '初期化処理
        lblH1.Visible = True
        lblH1S.Visible = True
        txtKOSU_12.Visible = True
        txtURKEI_12.Visible = True
        txtTASSEI_12.Visible = True
        txtTENPO_KOSU_12.Visible = True
        txtTENPO_URKEI_12.Visible = True
        txtTENPO_TASSEI_12.Visible = True
        ' Type 4 hides the column fed by gudtDataHani(12) in the header, detail and footer.
        ' GrpFTENPO_Format still parses txtTENPO_URKEI_12 and txtTENPO_YOSAN_12 even then, so
        ' their text must still parse.
        If gint推移Type = 4 Then
            lblH1.Visible = False
            lblH1S.Visible = False
            txtKOSU_12.Visible = False
            txtURKEI_12.Visible = False
            txtTASSEI_12.Visible = False
            txtTENPO_KOSU_12.Visible = False
            txtTENPO_URKEI_12.Visible = False
            txtTENPO_TASSEI_12.Visible = False
        End If

        ' Store footers always print. The report footer is hidden, so its total boxes never
        ' appear, and the all-stores figures come from the 99999 row instead.
        GrpFTENPO.Visible = True
        ReportFooter.Visible = False


        ' These names must match the DataField settings in the layout. TITLE, PGMID, VER, SEQ and
        ' DATE are set once below and never touched by FetchData, so they stay constant for the
        ' whole run.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        ' H_TENPO_CD and H_TENPO_NM serve the group header; TENPO_CD and TENPO_NM serve the
        ' footer. FetchData fills both pairs from the same TENPO value.
        Fields.Add("H_TENPO_CD")
        Fields.Add("H_TENPO_NM")
        Fields.Add("BUNRI_KEY")
        Fields.Add("DBNRI_KEY")
        Fields.Add("TENPO_KEY")
        ' Each measure gets thirteen fields: periods 1 to 12 plus an unsuffixed whole-range field.
        ' FetchData assigns all of them on every record.
        Fields.Add("KOSU_1")
        Fields.Add("KOSU_2")
        Fields.Add("KOSU_3")
        Fields.Add("KOSU_4")
        Fields.Add("KOSU_5")
        Fields.Add("KOSU_6")
        Fields.Add("KOSU_7")
        Fields.Add("KOSU_8")
        Fields.Add("KOSU_9")
        Fields.Add("KOSU_10")
        Fields.Add("KOSU_11")
        Fields.Add("KOSU_12")
        Fields.Add("KOSU")
        Fields.Add("URKEI_1")
        Fields.Add("URKEI_2")
        Fields.Add("URKEI_3")
        Fields.Add("URKEI_4")
        Fields.Add("URKEI_5")
        Fields.Add("URKEI_6")
        Fields.Add("URKEI_7")
        Fields.Add("URKEI_8")
        Fields.Add("URKEI_9")
        Fields.Add("URKEI_10")
        Fields.Add("URKEI_11")
        Fields.Add("URKEI_12")
        Fields.Add("URKEI")
        ' TASSEI fields hold text, either a formatted percentage or "", never a number.
        Fields.Add("TASSEI_1")
        Fields.Add("TASSEI_2")
        Fields.Add("TASSEI_3")
        Fields.Add("TASSEI_4")
        Fields.Add("TASSEI_5")
        Fields.Add("TASSEI_6")
        Fields.Add("TASSEI_7")
        Fields.Add("TASSEI_8")
        Fields.Add("TASSEI_9")
        Fields.Add("TASSEI_10")
        Fields.Add("TASSEI_11")
        Fields.Add("TASSEI_12")
        Fields.Add("TASSEI")
        ' YOSAN fields come from the row as formatted text, and the per-row rates are computed
        ' from the raw columns, not from this text.
        Fields.Add("YOSAN_1")
        Fields.Add("YOSAN_2")
        Fields.Add("YOSAN_3")
        Fields.Add("YOSAN_4")
        Fields.Add("YOSAN_5")
        Fields.Add("YOSAN_6")
        Fields.Add("YOSAN_7")
        Fields.Add("YOSAN_8")
        Fields.Add("YOSAN_9")
        Fields.Add("YOSAN_10")
        Fields.Add("YOSAN_11")
        Fields.Add("YOSAN_12")
        Fields.Add("YOSAN")
        ' BUMON_CD and BUMON_NM come from the row's CLASS column, not from a column named BUMON.
        Fields.Add("BUMON_CD")
        Fields.Add("BUMON_NM")
        Fields.Add("TENPO_CD")
        Fields.Add("TENPO_NM")
        ' Starting at 0 makes the very first detail row shaded, since Detail_Format shades even
        ' counts.
        i = 0 'カウンター初期化
        ' mintPage and mintGyo start at zero on each run of DataInitialize.
        mintPage = 0 'ページカウント初期化
        mintGyo = 0 '改行初期化
        mbln1LinePrint = True
        ' Radio entry 2 holds the 推移 option names and entry 3 holds the rate option names; the
        ' same indexes are used in sub検索条件設定処理. A 推移 type outside 1 to 4 leaves TITLE unset.
        Dim No As Integer = 2
        ' The same radio entry 2 also drives lbl11 in sub検索条件設定処理, so the title suffix and that
        ' line name the same option for types 1 to 4.
        Select Case gint推移Type
            Case 1
                ' Trim removes padding around the option name before it is bracketed. For example,
                ' a title "T" and an option "A  " give "T(A)".
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(No).mstrchkNm1.Trim() & ")"
            Case 2
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(No).mstrchkNm2.Trim() & ")"
            Case 3
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(No).mstrchkNm3.Trim() & ")"
            Case 4
                ' Under type 4 the title names the option whose column DataInitialize hid above.
                Fields("TITLE").Value = gHeaderTitle & "(" & gudtラジオボックス項目Data(No).mstrchkNm4.Trim() & ")"
        End Select
        Fields("PGMID").Value = gstrPGMID
        ' Program id and version are copied from globals as they are, without formatting.
        Fields("VER").Value = gstrVER
        ' "#######0" always prints at least one digit with no separators, for example 5 gives "5".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The label text is part of the custom date format string. Any text added to it must avoid
        ' date and time format letters such as y, M, d, H, m and s, or those letters are replaced
        ' by date parts.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        ' Slot 0 of the progress bar is its maximum, set to the number of rows FetchData will hand
        ' out.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' Called once per record. Rows are consumed in the order they sit in gdtbMain, and nothing
    ''' here sorts them, so any store or class ordering must already be in the table.
    ''' </summary>
    Private Sub RptMT2203_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' mintI is the index of the next gdtbMain row to hand to the report. Once it passes the
        ' last row, EOF ends the data. Returning before any field is set means no blank trailing
        ' record is printed.
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        ' mRow_Main holds this row only while the fields are filled. No other method in the class
        ' reads it; later handlers read the bound fields and controls instead.
        mRow_Main = gdtbMain.Rows(mintI)
        ' The same store code feeds three fields: the group key, the group-header code and the
        ' footer code. The "####0" format prints plain digits, for example 123 gives "123" and 0
        ' gives "0".
        Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "####0")
        ' Because header and footer codes share one format, the header code, the footer code and
        ' the group key always print the same digits.
        Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
        Fields("TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
        ' Store code 99999 marks the all-stores total row. Its code labels are hidden and its name
        ' becomes "店舗合計" instead of a store-name lookup. The Else branch has to switch the labels
        ' back on, because control visibility carries over from one record to the next.
        If CInt(mRow_Main("TENPO")) = 99999 Then
            ' The header label is hidden for the total row, but the group-header name field still
            ' receives the fixed total text below.
            lblH_TENPO_CD.Visible = False
            ' Header and footer get the same fixed name, so both ends of the total row's group
            ' agree without any name lookup.
            Fields("H_TENPO_NM").Value = "店舗合計"
            ' The footer code box is hidden on the same condition as the header code label, so
            ' both reappear together in the Else branch.
            txtTENPO_CD.Visible = False
            Fields("TENPO_NM").Value = "店舗合計"
        Else
            lblH_TENPO_CD.Visible = True
            ' Store names are looked up once for the header field and once for the footer field on
            ' every record.
            Fields("H_TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
            txtTENPO_CD.Visible = True
            Fields("TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
        End If

        ' "###0" prints the class code as plain digits, for example 7 gives "7". Detail_Format
        ' later reads this text back into the bookmark.
        Fields("BUMON_CD").Value = Format(mRow_Main("CLASS"), "###0")
        ' The name lookup receives the raw CLASS value, not the formatted code text.
        Fields("BUMON_NM").Value = gFncクラス名称取得(mRow_Main("CLASS"))


        ' Quantity, sales and budget values become formatted text with thousands separators, for
        ' example 1234567 gives "1,234,567". The store footer later parses its own text boxes back
        ' with CDec, so these values must stay in a form CDec accepts.
        Fields("KOSU_12").Value = Format(mRow_Main("KOSU_12"), "####,##0")
        ' Negative values keep the separators and a leading minus, for example -1234 gives
        ' "-1,234", and zero prints as "0".
        Fields("URKEI_12").Value = Format(mRow_Main("URKEI_12"), "####,##0")
        Fields("YOSAN_12").Value = Format(mRow_Main("YOSAN_12"), "####,##0")
        Fields("KOSU_11").Value = Format(mRow_Main("KOSU_11"), "####,##0")
        Fields("URKEI_11").Value = Format(mRow_Main("URKEI_11"), "####,##0")
        Fields("YOSAN_11").Value = Format(mRow_Main("YOSAN_11"), "####,##0")
        Fields("KOSU_10").Value = Format(mRow_Main("KOSU_10"), "####,##0")
        Fields("URKEI_10").Value = Format(mRow_Main("URKEI_10"), "####,##0")
        Fields("YOSAN_10").Value = Format(mRow_Main("YOSAN_10"), "####,##0")
        Fields("KOSU_9").Value = Format(mRow_Main("KOSU_9"), "####,##0")
        Fields("URKEI_9").Value = Format(mRow_Main("URKEI_9"), "####,##0")
        Fields("YOSAN_9").Value = Format(mRow_Main("YOSAN_9"), "####,##0")
        Fields("KOSU_8").Value = Format(mRow_Main("KOSU_8"), "####,##0")
        Fields("URKEI_8").Value = Format(mRow_Main("URKEI_8"), "####,##0")
        Fields("YOSAN_8").Value = Format(mRow_Main("YOSAN_8"), "####,##0")
        Fields("KOSU_7").Value = Format(mRow_Main("KOSU_7"), "####,##0")
        Fields("URKEI_7").Value = Format(mRow_Main("URKEI_7"), "####,##0")
        Fields("YOSAN_7").Value = Format(mRow_Main("YOSAN_7"), "####,##0")
        Fields("KOSU_6").Value = Format(mRow_Main("KOSU_6"), "####,##0")
        Fields("URKEI_6").Value = Format(mRow_Main("URKEI_6"), "####,##0")
        Fields("YOSAN_6").Value = Format(mRow_Main("YOSAN_6"), "####,##0")
        Fields("KOSU_5").Value = Format(mRow_Main("KOSU_5"), "####,##0")
        Fields("URKEI_5").Value = Format(mRow_Main("URKEI_5"), "####,##0")
        Fields("YOSAN_5").Value = Format(mRow_Main("YOSAN_5"), "####,##0")
        Fields("KOSU_4").Value = Format(mRow_Main("KOSU_4"), "####,##0")
        Fields("URKEI_4").Value = Format(mRow_Main("URKEI_4"), "####,##0")
        Fields("YOSAN_4").Value = Format(mRow_Main("YOSAN_4"), "####,##0")
        Fields("KOSU_3").Value = Format(mRow_Main("KOSU_3"), "####,##0")
        Fields("URKEI_3").Value = Format(mRow_Main("URKEI_3"), "####,##0")
        Fields("YOSAN_3").Value = Format(mRow_Main("YOSAN_3"), "####,##0")
        Fields("KOSU_2").Value = Format(mRow_Main("KOSU_2"), "####,##0")
        Fields("URKEI_2").Value = Format(mRow_Main("URKEI_2"), "####,##0")
        Fields("YOSAN_2").Value = Format(mRow_Main("YOSAN_2"), "####,##0")
        Fields("KOSU_1").Value = Format(mRow_Main("KOSU_1"), "####,##0")
        Fields("URKEI_1").Value = Format(mRow_Main("URKEI_1"), "####,##0")
        Fields("YOSAN_1").Value = Format(mRow_Main("YOSAN_1"), "####,##0")
        ' The unsuffixed KOSU, URKEI and YOSAN columns feed the whole-range boxes, the last column
        ' of each measure.
        Fields("KOSU").Value = Format(mRow_Main("KOSU"), "####,##0")
        Fields("URKEI").Value = Format(mRow_Main("URKEI"), "####,##0")
        Fields("YOSAN").Value = Format(mRow_Main("YOSAN"), "####,##0")

        '達成項目設定
        If CDec(mRow_Main("URKEI_12")) = 0 Or CDec(mRow_Main("YOSAN_12")) = 0 Then
            ' A zero in either sales or budget leaves the rate blank, which also keeps the decimal
            ' division below from throwing DivideByZeroException. The test uses Or rather than
            ' OrElse, so both columns are always converted, and a DBNull in either one throws
            ' InvalidCastException from CDec.
            Fields("TASSEI_12").Value = ""
        Else
            ' Rate type 1 divides budget by sales; every other rate type divides sales by budget.
            ' The "%" in the format multiplies by 100. For example, sales 1,200 and budget 1,000
            ' give "120.00%" normally and "83.33%" under type 1.
            If gintRituType = 1 Then
                Fields("TASSEI_12").Value = Format(CDec(mRow_Main("YOSAN_12")) / CDec(mRow_Main("URKEI_12")), "###0.00%")
            Else
                Fields("TASSEI_12").Value = Format(CDec(mRow_Main("URKEI_12")) / CDec(mRow_Main("YOSAN_12")), "###0.00%")
            End If
        End If
        ' Same rule as period 12: blank on a zero value, budget over sales for rate type 1,
        ' otherwise sales over budget.
        If CDec(mRow_Main("URKEI_11")) = 0 Or CDec(mRow_Main("YOSAN_11")) = 0 Then
            ' For example, sales 0 with budget 500 leaves TASSEI_11 blank under every rate type,
            ' because the zero test runs before the direction is chosen.
            Fields("TASSEI_11").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_11").Value = Format(CDec(mRow_Main("YOSAN_11")) / CDec(mRow_Main("URKEI_11")), "###0.00%")
            Else
                Fields("TASSEI_11").Value = Format(CDec(mRow_Main("URKEI_11")) / CDec(mRow_Main("YOSAN_11")), "###0.00%")
            End If
        End If
        ' Only an exact zero blanks the rate, so a negative value still divides. Sales -200
        ' against budget 1,000 gives "-20.00%" under the default direction.
        If CDec(mRow_Main("URKEI_10")) = 0 Or CDec(mRow_Main("YOSAN_10")) = 0 Then
            Fields("TASSEI_10").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_10").Value = Format(CDec(mRow_Main("YOSAN_10")) / CDec(mRow_Main("URKEI_10")), "###0.00%")
            Else
                Fields("TASSEI_10").Value = Format(CDec(mRow_Main("URKEI_10")) / CDec(mRow_Main("YOSAN_10")), "###0.00%")
            End If
        End If
        ' Small ratios keep their leading zero, for example sales 5 against budget 1,000 gives
        ' 0.005, printed as "0.50%".
        If CDec(mRow_Main("URKEI_9")) = 0 Or CDec(mRow_Main("YOSAN_9")) = 0 Then
            Fields("TASSEI_9").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_9").Value = Format(CDec(mRow_Main("YOSAN_9")) / CDec(mRow_Main("URKEI_9")), "###0.00%")
            Else
                Fields("TASSEI_9").Value = Format(CDec(mRow_Main("URKEI_9")) / CDec(mRow_Main("YOSAN_9")), "###0.00%")
            End If
        End If
        ' No separators appear in the rate format, so sales 123,456 against budget 10 gives
        ' "1234560.00%".
        If CDec(mRow_Main("URKEI_8")) = 0 Or CDec(mRow_Main("YOSAN_8")) = 0 Then
            Fields("TASSEI_8").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_8").Value = Format(CDec(mRow_Main("YOSAN_8")) / CDec(mRow_Main("URKEI_8")), "###0.00%")
            Else
                Fields("TASSEI_8").Value = Format(CDec(mRow_Main("URKEI_8")) / CDec(mRow_Main("YOSAN_8")), "###0.00%")
            End If
        End If
        ' Rounding happens only in Format, for example sales 1 against budget 3 gives "33.33%",
        ' and under type 1 the same values give "300.00%".
        If CDec(mRow_Main("URKEI_7")) = 0 Or CDec(mRow_Main("YOSAN_7")) = 0 Then
            Fields("TASSEI_7").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_7").Value = Format(CDec(mRow_Main("YOSAN_7")) / CDec(mRow_Main("URKEI_7")), "###0.00%")
            Else
                Fields("TASSEI_7").Value = Format(CDec(mRow_Main("URKEI_7")) / CDec(mRow_Main("YOSAN_7")), "###0.00%")
            End If
        End If
        ' Both operands are Decimal, so the quotient is a Decimal and keeps its precision until
        ' Format rounds it to two places.
        If CDec(mRow_Main("URKEI_6")) = 0 Or CDec(mRow_Main("YOSAN_6")) = 0 Then
            Fields("TASSEI_6").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_6").Value = Format(CDec(mRow_Main("YOSAN_6")) / CDec(mRow_Main("URKEI_6")), "###0.00%")
            Else
                Fields("TASSEI_6").Value = Format(CDec(mRow_Main("URKEI_6")) / CDec(mRow_Main("YOSAN_6")), "###0.00%")
            End If
        End If
        ' Rate type 3 uses the same sales-over-budget branch here as types 2 and 4; its own
        ' handling appears only in the store footer's budget boxes.
        If CDec(mRow_Main("URKEI_5")) = 0 Or CDec(mRow_Main("YOSAN_5")) = 0 Then
            Fields("TASSEI_5").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_5").Value = Format(CDec(mRow_Main("YOSAN_5")) / CDec(mRow_Main("URKEI_5")), "###0.00%")
            Else
                Fields("TASSEI_5").Value = Format(CDec(mRow_Main("URKEI_5")) / CDec(mRow_Main("YOSAN_5")), "###0.00%")
            End If
        End If
        ' A tiny non-zero value passes the zero test, so under type 1 a budget of 1,000 over sales
        ' of 0.001 gives "100000000.00%".
        If CDec(mRow_Main("URKEI_4")) = 0 Or CDec(mRow_Main("YOSAN_4")) = 0 Then
            Fields("TASSEI_4").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_4").Value = Format(CDec(mRow_Main("YOSAN_4")) / CDec(mRow_Main("URKEI_4")), "###0.00%")
            Else
                Fields("TASSEI_4").Value = Format(CDec(mRow_Main("URKEI_4")) / CDec(mRow_Main("YOSAN_4")), "###0.00%")
            End If
        End If
        ' Each period block writes only its own TASSEI field, so one period's result never depends
        ' on another's.
        If CDec(mRow_Main("URKEI_3")) = 0 Or CDec(mRow_Main("YOSAN_3")) = 0 Then
            Fields("TASSEI_3").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_3").Value = Format(CDec(mRow_Main("YOSAN_3")) / CDec(mRow_Main("URKEI_3")), "###0.00%")
            Else
                Fields("TASSEI_3").Value = Format(CDec(mRow_Main("URKEI_3")) / CDec(mRow_Main("YOSAN_3")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("URKEI_2")) = 0 Or CDec(mRow_Main("YOSAN_2")) = 0 Then
            Fields("TASSEI_2").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_2").Value = Format(CDec(mRow_Main("YOSAN_2")) / CDec(mRow_Main("URKEI_2")), "###0.00%")
            Else
                Fields("TASSEI_2").Value = Format(CDec(mRow_Main("URKEI_2")) / CDec(mRow_Main("YOSAN_2")), "###0.00%")
            End If
        End If
        If CDec(mRow_Main("URKEI_1")) = 0 Or CDec(mRow_Main("YOSAN_1")) = 0 Then
            Fields("TASSEI_1").Value = ""
        Else
            If gintRituType = 1 Then
                Fields("TASSEI_1").Value = Format(CDec(mRow_Main("YOSAN_1")) / CDec(mRow_Main("URKEI_1")), "###0.00%")
            Else
                Fields("TASSEI_1").Value = Format(CDec(mRow_Main("URKEI_1")) / CDec(mRow_Main("YOSAN_1")), "###0.00%")
            End If
        End If
        ' The whole-range rate follows the same rule using the URKEI and YOSAN totals.
        If CDec(mRow_Main("URKEI")) = 0 Or CDec(mRow_Main("YOSAN")) = 0 Then
            Fields("TASSEI").Value = ""
        Else
            If gintRituType = 1 Then
                ' Under type 1 the whole-range rate divides the total budget by the total sales,
                ' matching the twelve period blocks above.
                Fields("TASSEI").Value = Format(CDec(mRow_Main("YOSAN")) / CDec(mRow_Main("URKEI")), "###0.00%")
            Else
                Fields("TASSEI").Value = Format(CDec(mRow_Main("URKEI")) / CDec(mRow_Main("YOSAN")), "###0.00%")
            End If
        End If

        ' The row index advances only after every field of this record is set. The progress bar's
        ' current value (slot 1) then follows the number of rows consumed, against the maximum set
        ' in DataInitialize.
        mintI = mintI + 1
        ' The progress value is stored before the display call, so the display shows this row as
        ' already consumed.
        gcntFP.mcntFPintPbar(1) = mintI
        ' The display refresh runs once per fetched row and never on the EOF call, so the final
        ' value shown equals the number of rows handed out.
        gcntFP.cntsubFP_Disp(6)
        ' EOF False tells the report that the fields just set form a valid record.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' Runs once for each detail record after its fields are bound, so the text boxes it reads
    ''' already show the current record's values. It adds an optional bookmark and sets the row's
    ''' background from the shared counter i.
    ''' </summary>
    Private Sub Detail_Format(sender As Object, e As EventArgs) Handles Detail.Format
        ' With gintRbnFlag1 set to 1, each detail row adds a bookmark. The backslash nests it as
        ' store entry, then class entry, so rows whose store text is identical group under one
        ' store node.
        If gintRbnFlag1 = 1 Then
            ' For example, store key "12" and class code "3" give "(店舗：12)" followed by the header
            ' name label, then a backslash, then "(クラス：3)" and the class name.
            Me.Detail.AddBookmark("(店舗：" & txtTENPO_KEY.Text & ")" & lblH_TENPO_NM.Text & "\" & "(クラス：" & txtBUMON_CD.Text & ")" & txtBUMON_NM.Text)
        End If


        ' Even counts get the grey band and odd counts clear the back colour. For example counts
        ' 0, 1, 2 give shaded, plain, shaded. The counter restarts in the store footer.
        If i Mod 2 = 0 Then
            ' Gainsboro is applied to the whole Detail section, so every control in the row sits
            ' on the band.
            Me.Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            ' Assigning Nothing to a Color gives its default, Color.Empty, which clears the band
            ' that the previous row may have set.
            Me.Detail.BackColor = Nothing
        End If
        ' The counter rises only after the colour is chosen, so the next row takes the other
        ' shade.
        i = i + 1

    End Sub


    ''' <summary>
    ''' Adds intMonth months to dtmDate and returns the resulting month number. The month is read
    ''' from the date's text rather than from the Month property, so the current culture's date text
    ''' must have a four-digit year, a slash separator and a two-digit month starting at character
    ''' 5.
    ''' </summary>
    Private Function fnc月取得(dtmDate As Date, intMonth As Integer) As Integer

        ' AddMonths clamps to the end of a shorter month, for example 30 November plus 3 months
        ' gives 29 February in a leap year.
        Dim dtmDate1 As Date = dtmDate.AddMonths(intMonth)

        ' The Date is turned into text by implicit conversion, and the slashes are removed. With
        ' text "2024/02/29" this gives "20240229", characters 5 and 6 give "02", and CInt returns
        ' 2.
        Dim intMONTH1 As Integer = CInt(Mid(Replace(dtmDate1, "/", ""), 5, 2))

        ' A time part in the text does not affect the result, because only characters 5 and 6 are
        ' taken.
        Return intMONTH1

    End Function

    ''' <summary>
    ''' Runs for each store footer. It recomputes the store's rates from the text now shown in the
    ''' footer boxes, so every sales and budget box must hold text that CDec can parse. A blank box
    ''' throws InvalidCastException.
    ''' </summary>
    Private Sub GrpFTENPO_Format(sender As Object, e As EventArgs) Handles GrpFTENPO.Format
        '合計を出す
        If gintRituType = 3 Then

            ' For rate type 3, the footer budget boxes are overwritten with store totals looked up
            ' in gdtbTenpo rather than keeping their layout values. The store code is read back
            ' from the header label text, so that text must be an integer string for CInt.
            Call subTenpo_Total_Get(CInt(lblH_TENPO_CD.Text))
            ' "#0" prints the total with no separators and rounded to a whole number, for example
            ' 1234567.8 gives "1234568". That stays parseable by the CDec calls below.
            txtTENPO_YOSAN_12.Text = Format(gdecTotal(12), "#0")
            txtTENPO_YOSAN_11.Text = Format(gdecTotal(11), "#0")
            txtTENPO_YOSAN_10.Text = Format(gdecTotal(10), "#0")
            txtTENPO_YOSAN_9.Text = Format(gdecTotal(9), "#0")
            txtTENPO_YOSAN_8.Text = Format(gdecTotal(8), "#0")
            txtTENPO_YOSAN_7.Text = Format(gdecTotal(7), "#0")
            txtTENPO_YOSAN_6.Text = Format(gdecTotal(6), "#0")
            txtTENPO_YOSAN_5.Text = Format(gdecTotal(5), "#0")
            txtTENPO_YOSAN_4.Text = Format(gdecTotal(4), "#0")
            txtTENPO_YOSAN_3.Text = Format(gdecTotal(3), "#0")
            txtTENPO_YOSAN_2.Text = Format(gdecTotal(2), "#0")
            txtTENPO_YOSAN_1.Text = Format(gdecTotal(1), "#0")
            ' gdecTotal(0) goes to the unsuffixed budget box, and each gdecTotal(n) goes to the _n
            ' box, mirroring how subTenpo_Total_Get filled the array.
            txtTENPO_YOSAN.Text = Format(gdecTotal(0), "#0")

        End If
        '計算式を変換する
        If CDec(txtTENPO_URKEI_12.Text) = 0 Or CDec(txtTENPO_YOSAN_12.Text) = 0 Then
            ' Same blank-on-zero and rate-direction rules as the detail rows, applied to the store
            ' subtotals.
            txtTENPO_TASSEI_12.Text = ""
        Else
            If gintRituType = 1 Then
                ' Under type 1 the footer divides the store's budget text by its sales text, just
                ' as the detail rows do.
                txtTENPO_TASSEI_12.Text = Format(CDec(txtTENPO_YOSAN_12.Text) / CDec(txtTENPO_URKEI_12.Text), "###0.00%")
            Else
                ' Under rate type 3 the divisor is the "#0" budget written above; under other
                ' types it is whatever the footer box already shows.
                txtTENPO_TASSEI_12.Text = Format(CDec(txtTENPO_URKEI_12.Text) / CDec(txtTENPO_YOSAN_12.Text), "###0.00%")
            End If
        End If
        ' CDec accepts grouping commas under a culture that uses them, so footer text "1,200" and
        ' "1,000" gives "120.00%", the same result as a detail row.
        If CDec(txtTENPO_URKEI_11.Text) = 0 Or CDec(txtTENPO_YOSAN_11.Text) = 0 Then
            txtTENPO_TASSEI_11.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_11.Text = Format(CDec(txtTENPO_YOSAN_11.Text) / CDec(txtTENPO_URKEI_11.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_11.Text = Format(CDec(txtTENPO_URKEI_11.Text) / CDec(txtTENPO_YOSAN_11.Text), "###0.00%")
            End If
        End If
        ' Under rate type 3, sales text "1,500" against a budget written as "2000" gives "75.00%".
        If CDec(txtTENPO_URKEI_10.Text) = 0 Or CDec(txtTENPO_YOSAN_10.Text) = 0 Then
            txtTENPO_TASSEI_10.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_10.Text = Format(CDec(txtTENPO_YOSAN_10.Text) / CDec(txtTENPO_URKEI_10.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_10.Text = Format(CDec(txtTENPO_URKEI_10.Text) / CDec(txtTENPO_YOSAN_10.Text), "###0.00%")
            End If
        End If
        ' When a store's total is zero for a period, the footer rate for that period stays blank
        ' even if some of its classes had rates.
        If CDec(txtTENPO_URKEI_9.Text) = 0 Or CDec(txtTENPO_YOSAN_9.Text) = 0 Then
            txtTENPO_TASSEI_9.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_9.Text = Format(CDec(txtTENPO_YOSAN_9.Text) / CDec(txtTENPO_URKEI_9.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_9.Text = Format(CDec(txtTENPO_URKEI_9.Text) / CDec(txtTENPO_YOSAN_9.Text), "###0.00%")
            End If
        End If
        ' The footer rate comes from the summed sales and budget, not from the detail rates, so it
        ' can differ from any single class's figure.
        If CDec(txtTENPO_URKEI_8.Text) = 0 Or CDec(txtTENPO_YOSAN_8.Text) = 0 Then
            txtTENPO_TASSEI_8.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_8.Text = Format(CDec(txtTENPO_YOSAN_8.Text) / CDec(txtTENPO_URKEI_8.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_8.Text = Format(CDec(txtTENPO_URKEI_8.Text) / CDec(txtTENPO_YOSAN_8.Text), "###0.00%")
            End If
        End If
        ' A footer box that shows an empty string fails CDec before the zero test is even reached.
        If CDec(txtTENPO_URKEI_7.Text) = 0 Or CDec(txtTENPO_YOSAN_7.Text) = 0 Then
            txtTENPO_TASSEI_7.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_7.Text = Format(CDec(txtTENPO_YOSAN_7.Text) / CDec(txtTENPO_URKEI_7.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_7.Text = Format(CDec(txtTENPO_URKEI_7.Text) / CDec(txtTENPO_YOSAN_7.Text), "###0.00%")
            End If
        End If
        ' Both CDec calls in the test always run because of Or, so a blank budget box throws even
        ' when sales is already zero.
        If CDec(txtTENPO_URKEI_6.Text) = 0 Or CDec(txtTENPO_YOSAN_6.Text) = 0 Then
            txtTENPO_TASSEI_6.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_6.Text = Format(CDec(txtTENPO_YOSAN_6.Text) / CDec(txtTENPO_URKEI_6.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_6.Text = Format(CDec(txtTENPO_URKEI_6.Text) / CDec(txtTENPO_YOSAN_6.Text), "###0.00%")
            End If
        End If
        ' The result is written back to the footer box's Text directly, not through Fields, so it
        ' affects only this footer's print.
        If CDec(txtTENPO_URKEI_5.Text) = 0 Or CDec(txtTENPO_YOSAN_5.Text) = 0 Then
            txtTENPO_TASSEI_5.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_5.Text = Format(CDec(txtTENPO_YOSAN_5.Text) / CDec(txtTENPO_URKEI_5.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_5.Text = Format(CDec(txtTENPO_URKEI_5.Text) / CDec(txtTENPO_YOSAN_5.Text), "###0.00%")
            End If
        End If
        ' Each block reads its own pair of boxes, so one period's parse failure stops the rest of
        ' the method from running.
        If CDec(txtTENPO_URKEI_4.Text) = 0 Or CDec(txtTENPO_YOSAN_4.Text) = 0 Then
            txtTENPO_TASSEI_4.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_4.Text = Format(CDec(txtTENPO_YOSAN_4.Text) / CDec(txtTENPO_URKEI_4.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_4.Text = Format(CDec(txtTENPO_URKEI_4.Text) / CDec(txtTENPO_YOSAN_4.Text), "###0.00%")
            End If
        End If
        ' For example, sales "0" and budget "5,000" leave the rate blank for this period.
        If CDec(txtTENPO_URKEI_3.Text) = 0 Or CDec(txtTENPO_YOSAN_3.Text) = 0 Then
            txtTENPO_TASSEI_3.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_3.Text = Format(CDec(txtTENPO_YOSAN_3.Text) / CDec(txtTENPO_URKEI_3.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_3.Text = Format(CDec(txtTENPO_URKEI_3.Text) / CDec(txtTENPO_YOSAN_3.Text), "###0.00%")
            End If
        End If
        ' Under type 1, budget "3,000" over sales "1,000" gives "300.00%".
        If CDec(txtTENPO_URKEI_2.Text) = 0 Or CDec(txtTENPO_YOSAN_2.Text) = 0 Then
            txtTENPO_TASSEI_2.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_2.Text = Format(CDec(txtTENPO_YOSAN_2.Text) / CDec(txtTENPO_URKEI_2.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_2.Text = Format(CDec(txtTENPO_URKEI_2.Text) / CDec(txtTENPO_YOSAN_2.Text), "###0.00%")
            End If
        End If
        ' Period 1 follows the same rules as the other periods; the blank-or-percent choice
        ' depends only on its own two boxes.
        If CDec(txtTENPO_URKEI_1.Text) = 0 Or CDec(txtTENPO_YOSAN_1.Text) = 0 Then
            txtTENPO_TASSEI_1.Text = ""
        Else
            If gintRituType = 1 Then
                txtTENPO_TASSEI_1.Text = Format(CDec(txtTENPO_YOSAN_1.Text) / CDec(txtTENPO_URKEI_1.Text), "###0.00%")
            Else
                txtTENPO_TASSEI_1.Text = Format(CDec(txtTENPO_URKEI_1.Text) / CDec(txtTENPO_YOSAN_1.Text), "###0.00%")
            End If
        End If
        ' The whole-range footer rate uses the unsuffixed boxes, which under rate type 3 hold
        ' gdecTotal(0).
        If CDec(txtTENPO_URKEI.Text) = 0 Or CDec(txtTENPO_YOSAN.Text) = 0 Then
            txtTENPO_TASSEI.Text = ""
        Else
            ' Under type 1, budget text "2000" over sales text "1,600" gives "125.00%".
            If gintRituType = 1 Then
                txtTENPO_TASSEI.Text = Format(CDec(txtTENPO_YOSAN.Text) / CDec(txtTENPO_URKEI.Text), "###0.00%")
            Else
                txtTENPO_TASSEI.Text = Format(CDec(txtTENPO_URKEI.Text) / CDec(txtTENPO_YOSAN.Text), "###0.00%")
            End If
        End If

        ' Resetting the counter here makes the first detail row of every store shaded, whatever
        ' the row count of the previous store was.
        i = 0

    End Sub

    ''' <summary>
    ''' Fills gdecTotal(0) with the store's overall total and gdecTotal(1) to (12) with the period
    ''' totals, so gdecTotal must have at least 13 elements. Rows.Find needs gdtbTenpo to have a
    ''' primary key of exactly one column; without one it throws MissingPrimaryKeyException.
    ''' </summary>
    Private Sub subTenpo_Total_Get(intTENPO As Integer)

        ' JJ indexes gdecTotal from 0 to 12 inclusive, which is thirteen slots.
        Dim JJ As Integer
        ' A one-element array, so it can hold only one key value for Rows.Find.
        Dim objPrimary_KEY(0) As Object
        ' It stays Nothing when no gdtbTenpo row has this store as its key.
        Dim mRow_Find As DataRow 'データロウ検索用

        ' All thirteen totals are zeroed first, so a store missing from gdtbTenpo yields zero
        ' budgets, and the footer rates for that store then print blank.
        For JJ = 0 To 12
            ' The zeroing happens on every call, so values left from the previous store never
            ' carry over.
            gdecTotal(JJ) = 0
        Next JJ

        ' The store code goes in as an Integer; the header label text has already been converted
        ' with CInt by the caller.
        objPrimary_KEY(0) = intTENPO
        ' The key array holds one element, so the table's primary key must be the single store
        ' column.
        mRow_Find = gdtbTenpo.Rows.Find(objPrimary_KEY)

        ' An empty Then branch means a missing store leaves the thirteen zeroes from the loop
        ' above.
        If mRow_Find Is Nothing Then
        Else

            ' A DBNull in any TOTAL column fails the implicit conversion to Decimal and throws.
            gdecTotal(0) = mRow_Find("TOTAL")
            ' TOTAL_n goes to gdecTotal(n), which GrpFTENPO_Format writes to the matching _n
            ' budget box.
            gdecTotal(1) = mRow_Find("TOTAL_1")
            gdecTotal(2) = mRow_Find("TOTAL_2")
            gdecTotal(3) = mRow_Find("TOTAL_3")
            gdecTotal(4) = mRow_Find("TOTAL_4")
            gdecTotal(5) = mRow_Find("TOTAL_5")
            gdecTotal(6) = mRow_Find("TOTAL_6")
            gdecTotal(7) = mRow_Find("TOTAL_7")
            gdecTotal(8) = mRow_Find("TOTAL_8")
            gdecTotal(9) = mRow_Find("TOTAL_9")
            gdecTotal(10) = mRow_Find("TOTAL_10")
            gdecTotal(11) = mRow_Find("TOTAL_11")
            ' TOTAL_12 fills the last slot, index 12, so gdecTotal's upper bound must be at least
            ' 12.
            gdecTotal(12) = mRow_Find("TOTAL_12")

        End If

    End Sub


    ''' <summary>
    ''' Header columns run in reverse of the period array. lblH1 shows gudtDataHani(12) and lblH13
    ''' shows gudtDataHani(0), matching the detail layout where the _12 boxes sit under lblH1.
    ''' Period bounds are integers printed through "0000/00/00", for example 12345678 gives
    ''' "1234/56/78".
    ''' </summary>
    Private Sub subヘッダー項目設定処理()
        '年月
        If gint推移Type = 1 Then
            ' For 推移 type 1 the start-bound labels are blanked and only the end bounds below are
            ' shown.
            lblH1.Text = ""
            lblH2.Text = ""
            lblH3.Text = ""
            lblH4.Text = ""
            lblH5.Text = ""
            lblH6.Text = ""
            lblH7.Text = ""
            lblH8.Text = ""
            lblH9.Text = ""
            lblH10.Text = ""
            lblH11.Text = ""
            lblH12.Text = ""
            lblH13.Text = ""
        Else
            lblH1.Text = Format(gudtDataHani(12).intDate_S, "0000/00/00")
            lblH2.Text = Format(gudtDataHani(11).intDate_S, "0000/00/00")
            lblH3.Text = Format(gudtDataHani(10).intDate_S, "0000/00/00")
            lblH4.Text = Format(gudtDataHani(9).intDate_S, "0000/00/00")
            lblH5.Text = Format(gudtDataHani(8).intDate_S, "0000/00/00")
            lblH6.Text = Format(gudtDataHani(7).intDate_S, "0000/00/00")
            lblH7.Text = Format(gudtDataHani(6).intDate_S, "0000/00/00")
            lblH8.Text = Format(gudtDataHani(5).intDate_S, "0000/00/00")
            lblH9.Text = Format(gudtDataHani(4).intDate_S, "0000/00/00")
            lblH10.Text = Format(gudtDataHani(3).intDate_S, "0000/00/00")
            lblH11.Text = Format(gudtDataHani(2).intDate_S, "0000/00/00")
            lblH12.Text = Format(gudtDataHani(1).intDate_S, "0000/00/00")
            ' lblH13 shows index 0, and no 推移 type hides it, unlike lblH1 under type 4.
            lblH13.Text = Format(gudtDataHani(0).intDate_S, "0000/00/00")
        End If

        ' End bounds are written for every 推移 type. A bound of 0 prints as "0000/00/00", because
        ' every placeholder is a zero digit.
        lblH1S.Text = Format(gudtDataHani(12).intDate_E, "0000/00/00")
        lblH2S.Text = Format(gudtDataHani(11).intDate_E, "0000/00/00")
        lblH3S.Text = Format(gudtDataHani(10).intDate_E, "0000/00/00")
        lblH4S.Text = Format(gudtDataHani(9).intDate_E, "0000/00/00")
        lblH5S.Text = Format(gudtDataHani(8).intDate_E, "0000/00/00")
        lblH6S.Text = Format(gudtDataHani(7).intDate_E, "0000/00/00")
        lblH7S.Text = Format(gudtDataHani(6).intDate_E, "0000/00/00")
        lblH8S.Text = Format(gudtDataHani(5).intDate_E, "0000/00/00")
        lblH9S.Text = Format(gudtDataHani(4).intDate_E, "0000/00/00")
        lblH10S.Text = Format(gudtDataHani(3).intDate_E, "0000/00/00")
        lblH11S.Text = Format(gudtDataHani(2).intDate_E, "0000/00/00")
        lblH12S.Text = Format(gudtDataHani(1).intDate_E, "0000/00/00")
        ' gudtDataHani must have entries 0 to 12, or these lines throw IndexOutOfRangeException.
        lblH13S.Text = Format(gudtDataHani(0).intDate_E, "0000/00/00")

        ' Header names are taken from entries 2 and 1 of the header-name table. lblH18 then takes
        ' the label of the chosen rate option from radio entry 3. A rate type outside 1 to 4
        ' leaves lblH18 with its layout text.
        lblH14.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm3
        ' lblH14 and lblH16 take names 3 and 4 of header entry 2; lblH15 and lblH17 take names 15
        ' and 17 of entry 1.
        lblH16.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm4

        lblH15.Text = gudt帳票ヘッダー項目Data(1).mstrHeaderNm15
        lblH17.Text = gudt帳票ヘッダー項目Data(1).mstrHeaderNm17


        ' lblH18 and lbl13 both follow gintRituType, so the column header and the condition line
        ' name the same rate option.
        Select Case gintRituType
            Case 1
                ' These option names are used without Trim, unlike the title in DataInitialize, so
                ' any padding in them is printed.
                lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm1
            Case 2
                lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm2
            Case 3
                lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm3
            Case 4
                lblH18.Text = gudtラジオボックス項目Data(3).mstrchkNm4
        End Select

    End Sub

    ''' <summary>
    ''' Collects the enabled search conditions, sorts them by their vertical position POSY, and
    ''' prints them into the numbered condition label slots. The summary-option and rate-option
    ''' lines are then added to lbl11 and lbl13.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        ' dtbTitle starts as a new empty table; subdtbTilet_New_Set gives it its columns before
        ' any row is added.
        Dim dtbTitle As New DataTable
        ' The sorted copy is built in dtbtitle_New and then replaces dtbTitle.
        Dim dtbtitle_New As DataTable
        Dim dtbtitle_View As DataView
        Dim sort As String
        Dim intJ As Integer
        ' The sort names POSY with no direction, so it is ascending: the smallest POSY comes first
        ' and goes to slot 0.
        sort = " POSY "
        ' The columns must exist before Sub検索条件格納 runs, because that method writes to them by
        ' name.
        subdtbTilet_New_Set(dtbTitle)
        ' intJ starts at -1 and Sub検索条件格納 raises it once per row added, so afterwards it holds the
        ' index of the last row (row count minus one). It stays at -1 when no condition is
        ' enabled, and the display loop then runs zero times.
        intJ = -1
        ' intJ is passed ByRef, so the count of added rows comes back in it.
        Call Sub検索条件格納(dtbTitle, intJ)

        ' A DataView sort only changes the order seen through the view; Rows(n) on the base table
        ' keeps insertion order. Copying the sorted view row by row into a clone is what lets
        ' Sub検索条件設定 read the conditions by index in POSY order.
        dtbtitle_View = dtbTitle.DefaultView
        ' DefaultView is taken before the sort is set; setting Sort afterwards still reorders what
        ' the loop below enumerates.
        dtbtitle_New = dtbTitle.Clone
        ' Clone copies the columns and their defaults but no rows, so the sorted table starts
        ' empty.
        dtbtitle_View.Sort = sort
        ' Each enumerated DataRowView follows the view's POSY order.
        For Each dtbRowView As DataRowView In dtbtitle_View
            ' ImportRow copies the row's values into the clone, whose columns match because it
            ' came from Clone.
            dtbtitle_New.ImportRow(dtbRowView.Row)
        Next
        ' The unsorted source table is emptied before the sorted copy replaces it.
        dtbTitle.Clear()
        ' From here on dtbTitle refers to the sorted copy, which Sub検索条件設定 reads by index.
        dtbTitle = dtbtitle_New
        ' intJ is passed as the last row index, so it must equal the sorted table's row count
        ' minus one.
        Call Sub検索条件設定(dtbTitle, intJ)
        ' The local reference is released once the labels are filled; the labels keep the text
        ' copied into them.
        dtbTitle = Nothing
        '売上構成比
        Dim No As Integer = 2
        ' The summary-option line is shown only when radio entry 2 is enabled. It accepts 推移 types
        ' 1 to 8, while the title in DataInitialize covers only 1 to 4.
        If gudtラジオボックス項目Data(No).mintFlag = 1 Then
            ' lbl11 is only switched on here, so when entry 2 is disabled it keeps its layout
            ' visibility.
            lbl11.Visible = True
            ' A 推移 type outside 1 to 8 leaves lbl11 visible with its layout text.
            Select Case gint推移Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm4
                Case 5
                    ' Types 5 to 8 also get an option line here, although DataInitialize leaves
                    ' the title unset for them.
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm8
            End Select
        End If
        '達成区分
        No = 3
        ' The rate-option line is shown only when radio entry 3 is enabled, and it follows
        ' gintRituType the same way.
        If gudtラジオボックス項目Data(No).mintFlag = 1 Then
            ' lbl13 is switched on here only; a disabled entry 3 leaves its layout visibility in
            ' place.
            lbl13.Visible = True
            ' A rate type outside 1 to 8 leaves lbl13 visible with its layout text.
            Select Case gintRituType
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(No).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(No).mstrchkNm8
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Gives an empty table the five condition columns and their defaults. Calling it a second time
    ''' on the same table would throw DuplicateNameException at the first Columns.Add, since Clear
    ''' removes rows but not columns.
    ''' </summary>
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)
        ' Clear removes rows only; on the new table from sub検索条件設定処理 there is nothing to remove.
        dtbtitle.Clear()
        ' NAME, FROM and the To column are strings, while POSY and TOFLAG are Int32, so the POSY
        ' sort is numeric rather than text.
        dtbtitle.Columns.Add("NAME", GetType(System.String))
        dtbtitle.Columns.Add("POSY", GetType(System.Int32))
        dtbtitle.Columns.Add("FROM", GetType(System.String))
        ' The column is declared as "To" but rows write "TO". That lookup still finds this column
        ' because DataColumnCollection falls back to a case-insensitive name match when there is
        ' only one candidate. Adding a second column that differs only in case would break it.
        dtbtitle.Columns.Add("To", GetType(System.String))
        dtbtitle.Columns.Add("TOFLAG", GetType(System.Int32))
        ' The defaults matter for rows that skip the To part: TO stays "" and TOFLAG stays 0, so
        ' the "kara"/To labels are left untouched for that condition.
        dtbtitle.Columns("NAME").DefaultValue = ""
        ' POSY defaults to 0, so a row that never set it would sort first and take slot 0.
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' This walks the condition items 1 to 23 in a fixed order. Each enabled item adds a row and
    ''' raises intJ by exactly one, and the two must stay in step because the caller uses intJ as
    ''' the last valid row index. The "*" characters are stripped from every item name before it is
    ''' printed.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        ' One DataRow variable is reused for every item; each NewRow call gives it a fresh
        ' detached row.
        Dim dtbRow_HeadEnd As DataRow
        ' No runs through the fixed item numbers, and the Select Case picks the form controls for
        ' each item.
        Dim No As Integer

        ' Only items 1, 6, 7, 8 and 19 have a free-selection block; for any other item a flag of
        ' 10 or 11 adds no row.
        For No = 1 To 23
            ' Inside the With block, .gudt項目Data refers to the print-range form's item table,
            ' while the text boxes are named in full.
            With gFrmプリント範囲
                Select Case No
                    Case 1
                        '店舗     指定範囲可・自由選択可
                        If .gudt項目Data(No).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            ' The store condition prints when it is enabled or when a single
                            ' processing store is fixed (gintIni処理店舗 not 99999). The To part is
                            ' added only in the all-stores case, so a fixed store shows its From
                            ' value alone.
                            intJ = intJ + 1
                            ' A row from NewRow is not in the table until Rows.Add, and columns it
                            ' never sets take the defaults from subdtbTilet_New_Set.
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            ' Every asterisk is removed, for example a name "*ABC*" prints as
                            ' "ABC".
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            ' The store From text is copied from the form as is, with no
                            ' formatting.
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt店舗From.Text

                            If gintIni処理店舗 = 99999 Then
                                ' When a fixed store skips this block, TO stays "" and TOFLAG
                                ' stays 0, so slot 0's separator and To label are not shown for
                                ' it.
                                dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt店舗To.Text
                                ' TOFLAG decides whether the To part is printed; it is copied only
                                ' alongside the To text.
                                dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            End If
                            ' This Rows.Add must match the intJ increment above; both run only
                            ' inside the same If.
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If

                        If .gudt項目Data(No).mintFlag = 10 Or .gudt項目Data(No).mintFlag = 11 Then
                            ' This second block can also run for the store item. With flag 10 or 11 and
                            ' a fixed processing store, two store rows are added and intJ rises
                            ' twice.
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = "自由選択"
                            dtbRow_HeadEnd("TO") = ""
                            dtbRow_HeadEnd("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 2 has no free-selection block, so it adds at most one row.
                    Case 2
                        '年月     指定範囲可
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            ' Year-month is included based on whether its label is visible on the
                            ' print-range form, not on its item flag.
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            ' Year-month From and To come straight from the form's text boxes,
                            ' with no check that either is filled in.
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt年月From.Text
                            ' TO is always written for year-month, but it prints only if that
                            ' item's TOFLAG is 1.
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt年月To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    Case 3
                        '精算日付   指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            ' The item flag decides inclusion here, unlike item 2, which depends
                            ' on a label's visibility.
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The date's To part and its TOFLAG are taken only while the date To
                            ' box is visible. Otherwise the row keeps the "" and 0 defaults and
                            ' prints as a single date.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt日付To.Text
                                dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            End If
                            ' The row is added whether or not the To part was set.
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Items 4 and 5 follow the common pattern: flag 1 adds one row with From, To
                    ' and TOFLAG from the form.
                    Case 4
                        '大分類     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt大分類From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt大分類To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 5 has no free-selection block, so flags 10 and 11 add nothing for it.
                    Case 5
                        '分類     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt分類From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt分類To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 6 can add a range row for flag 1 or a free-selection row for flag 10 or
                    ' 11, never both, since one flag cannot take two values.
                    Case 6
                        '部門      指定範囲可・自由選択可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt部門From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt部門To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                        ' Flag 10 or 11 marks a free selection. The row then shows the fixed text
                        ' "自由選択" with an empty To part and TOFLAG 0, so no range separator
                        ' appears.
                        If .gudt項目Data(No).mintFlag = 10 Or .gudt項目Data(No).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = "自由選択"
                            dtbRow_HeadEnd("TO") = ""
                            dtbRow_HeadEnd("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 7 repeats item 6's two-block pattern with the supplier From and To
                    ' boxes.
                    Case 7
                        '仕入先     指定範囲可・自由選択可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt仕入先To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                        ' The free-selection row shares POSY with the range row, but only one of
                        ' the two is ever added for a given flag.
                        If .gudt項目Data(No).mintFlag = 10 Or .gudt項目Data(No).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = "自由選択"
                            dtbRow_HeadEnd("TO") = ""
                            dtbRow_HeadEnd("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If


                    ' Item 8 follows the same two-block pattern as items 6 and 7.
                    Case 8
                        'メーカー     指定範囲可・自由選択
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                        If .gudt項目Data(No).mintFlag = 10 Or .gudt項目Data(No).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = "自由選択"
                            dtbRow_HeadEnd("TO") = ""
                            dtbRow_HeadEnd("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Items 9 to 18 add a row only for flag 1, even where the comment mentions
                    ' free selection.
                    Case 9
                        '商品     指定範囲可  (e-lbl10)
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt商品From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt商品To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 10 uses the same single-row pattern as item 9.
                    Case 10
                        '得意先     指定範囲可  (e-lbl10)
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt得意先From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt得意先To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    Case 11
                        '担当者   指定範囲可  (e-lbl10)
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt担当者From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt担当者To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' The class condition is the twelfth item; its slot depends on its POSY, not
                    ' on this position in the loop.
                    Case 12
                        'クラス 指定範囲可  (e-lbl10)
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txtクラスTo.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 13 uses the same single-row pattern with its own From and To boxes.
                    Case 13
                        '委託   指定範囲可  (e-lbl10)
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt委託From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt委託To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Although the comment mentions free selection, item 14 only handles flag 1.
                    Case 14
                        'レポート     指定範囲可・自由選択
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txtレポートTo.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 15 also handles only flag 1, despite its comment.
                    Case 15
                        'レジ     指定範囲可・自由選択
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txtレジTo.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 16 adds a row only for flag 1.
                    Case 16
                        '品番 指定範囲可・自由選択  (e-lbl10)
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt品番From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt品番To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    Case 17
                        'カラー     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txtカラーTo.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    Case 18
                        'サイズ     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txtサイズTo.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 19 is the last item with a free-selection block.
                    Case 19
                        '季節     指定範囲可・自由選択可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt季節From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt季節To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                        ' A flag of 10 or 11 on item 19 adds the fixed "自由選択" row with no To part.
                        If .gudt項目Data(No).mintFlag = 10 Or .gudt項目Data(No).mintFlag = 11 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = "自由選択"
                            dtbRow_HeadEnd("TO") = ""
                            dtbRow_HeadEnd("TOFLAG") = 0
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Items 20 to 23 are date-range items that each add one row for flag 1.
                    Case 20
                        '年月日     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt年月日From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt年月日To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 21 repeats item 20's pattern with the second date pair.
                    Case 21
                        '年月日２     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt年月日２To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    Case 22
                        '年月日３     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt年月日３To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                    ' Item 23 is the last item, so POSY order alone decides where its row lands
                    ' among the slots.
                    Case 23
                        '年月日４     指定範囲可
                        If .gudt項目Data(No).mintFlag = 1 Then
                            intJ = intJ + 1
                            dtbRow_HeadEnd = dtbTitle.NewRow
                            dtbRow_HeadEnd("POSY") = .gudt項目Data(No).mintPosY
                            dtbRow_HeadEnd("NAME") = Replace(.gudt項目Data(No).mstrName, "*", "")
                            dtbRow_HeadEnd("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            dtbRow_HeadEnd("TO") = gFrmプリント範囲.txt年月日４To.Text
                            dtbRow_HeadEnd("TOFLAG") = .gudt項目Data(No).mintToTxtFlag
                            dtbTitle.Rows.Add(dtbRow_HeadEnd)
                        End If
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Slot numbers are positions in the POSY-sorted table, not fixed condition kinds. Slot 0 takes
    ''' whichever condition sorted first, whatever the comment beside it says, and its name label is
    ''' filled from that row's NAME. Only slots 0 to 9 have labels, so any tenth or later condition
    ''' is read but not shown.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)

        ' dtbRow takes each sorted row in turn; only its NAME, FROM, TO and TOFLAG columns are
        ' read.
        Dim dtbRow As DataRow
        Dim int行 As Integer

        ' With intmax -1 the loop never runs. A value above the last row index would make
        ' Rows(int行) throw.
        For int行 = 0 To intmax
            ' Rows are read by index from the sorted table, so int行 0 is the condition with the
            ' smallest POSY.
            dtbRow = dtbTitle.Rows(int行)
            ' Indexes above 9 match no Case and are skipped without error.
            Select Case int行
                Case 0
                    '店舗
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        ' The "kara" separator and the To label are only switched on here, when
                        ' TOFLAG is 1; nothing in this method switches them off.
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        ' TO is never DBNull here, because its column default is "".
                        lbl1To.Text = dtbRow("TO")
                    End If
                    ' The name and From labels are switched on for every used slot, whatever its
                    ' TOFLAG.
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    ' NAME is already free of asterisks, because Sub検索条件格納 stripped them.
                    lbl1.Text = dtbRow("NAME")
                    ' For a free-selection row FROM holds "自由選択", so that text is what prints in
                    ' the From label.
                    lbl1From.Text = dtbRow("FROM")
                ' For example, with conditions at POSY 10, 30 and 20, slot 1 receives the
                ' condition at POSY 20.
                Case 1
                    'クラス
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = dtbRow("TO")
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = dtbRow("NAME")
                    lbl2From.Text = dtbRow("FROM")
                ' Slot 2 takes the third-lowest POSY, whatever condition that is.
                Case 2
                    '年月
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = dtbRow("TO")
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = dtbRow("NAME")
                    lbl3From.Text = dtbRow("FROM")
                ' Slot 3 uses the lbl4 controls, so the label number is always the slot index plus
                ' one.
                Case 3
                    '精算日付
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = dtbRow("TO")
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = dtbRow("NAME")
                    lbl4From.Text = dtbRow("FROM")
                ' Slot 4 drives lbl5 and its partners.
                Case 4
                    '大分類
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = dtbRow("TO")
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = dtbRow("NAME")
                    lbl5From.Text = dtbRow("FROM")
                ' Slot 5 drives lbl6 and its partners.
                Case 5
                    '分類
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = dtbRow("TO")
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = dtbRow("NAME")
                    lbl6From.Text = dtbRow("FROM")
                ' Slot 6 drives lbl7; a free-selection row here shows no separator because its
                ' TOFLAG is 0.
                Case 6
                    '部門
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = dtbRow("TO")
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = dtbRow("NAME")
                    lbl7From.Text = dtbRow("FROM")
                ' Slot 7 drives lbl8 and its partners.
                Case 7
                    '仕入先
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = dtbRow("TO")
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = dtbRow("NAME")
                    lbl8From.Text = dtbRow("FROM")
                ' Slot 8 drives lbl9 and its partners.
                Case 8
                    'メーカー
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = dtbRow("TO")
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = dtbRow("NAME")
                    lbl9From.Text = dtbRow("FROM")
                ' Slot 9 is the last one with labels; it drives lbl10.
                Case 9
                    '　     指定範囲可
                    If CInt(dtbRow("TOFLAG")) = 1 Then
                        ' As in every slot, the separator and To label are only switched on and
                        ' never hidden in this method.
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = dtbRow("TO")
                    End If
                    ' After this slot, later rows have nowhere to print, so a condition that sorts
                    ' eleventh or later never appears.
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = dtbRow("NAME")
                    lbl10From.Text = dtbRow("FROM")
            End Select
        Next
    End Sub
End Class
