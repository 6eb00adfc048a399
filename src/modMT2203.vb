''' <summary>
''' Globals shared by mFrmMT2203, the print-range dialog and the report, and the program's start.
''' </summary>
Public Module modMT2203

#Region "構造体"
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    ''' <summary>One check-box or radio-button group of the dialog: up to six options.</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Each of options 1 to 6 takes five fields in the same order: a Boolean flag, an X and a
        ''' Y, its text and a checked state. Options 7 and 8 carry only a text.
        ''' </summary>
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
        Public mstrchkNm7 As String
        Public mstrchkNm8 As String
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' Each entry holds thirty name slots. gudt帳票ヘッダー項目Data below holds five such entries, so
        ''' there are 150 slots in all.
        ''' </summary>
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    ''' <summary>One period: start and end, and the same period a year earlier (yyyyMMdd).</summary>
    Public Structure udtDataHani
        Public intDate_S As Integer
        Public intDate_E As Integer
        Public intDate_ZS As Integer
        Public intDate_ZE As Integer
    End Structure

    Public Structure udtItemData
        Public intTENPO As Integer
        Public intCLASS As Integer
        Public decKosu As Decimal
        Public decUrkei As Decimal
        Public decYosan As Decimal
    End Structure
#End Region

#Region "共通オブジェクト"
    ''' <summary>
    ''' Each helper here is built once, as a module field, and shared by every form. The
    ''' clsMaster-based ones start with mcnnMate and mobjcommDB as Nothing, so a query through
    ''' fncSelect or fncシステム_get cannot run until those fields are set.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTenpo
    ''' <summary>
    ''' These plain clsMaster instances expose only the connection and the common object; their one
    ''' query method, fncSelect, is Protected and cannot be called from here.
    ''' </summary>
    Public gobjDbnri As New clsMaster
    Public gobjBunri As New clsMaster
    Public gobjBumon As New clsMaster
    Public gobjTanto As New clsTanto
    Public gobjSiire As New clsMaster
    Public gobjMaker As New clsMaster
    Public gobjSyohn As New clsMaster
    Public gobjKmf As New clsMaster
    Public gobjClass As New clsClass
    Public gobjSNAME As New clsMaster
    Public gobjRegmf As New clsMaster
    Public gobjSystm As New clsSystm
    Public gobj日付管理 As New cls日付管理
    ''' <summary>
    ''' The three forms are module fields as well, so each is a single instance for the whole run
    ''' rather than one per use.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmMs_Get As New FrmMs_Get
    ''' <summary>
    ''' Built with no connection string, so it starts unopened and cannot reach a database until one
    ''' is given to it.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection
    ''' <summary>The dialog's key row; the dialog hands its own CntFP in here when it is created.</summary>
    Public gcntFP As CntFP
#End Region

#Region "データ"
    Public gdtbMain As New DataTable
    Public gdtbTenpo As New DataTable
    ''' <summary>
    ''' VB declares the upper bound, not the count: (23) gives 24 entries, indices 0 to 23. The
    ''' other arrays here follow the same rule, so gudtDataHani(12) and gdecTotal(12) each hold 13
    ''' and gudtCommandData(5) holds 6.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    Public gudtCommandData(5) As udtCommandData
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtDataHani(12) As udtDataHani
    Public gItemData As udtItemData
    Public gdecTotal(12) As Decimal
#End Region

#Region "値"
    ''' <summary>
    ''' This is the prefix of the print window's title and the pgmid key of the prtseq row whose
    ''' seq_no each print advances, from 999 back to 1. Changing it points printing at another
    ''' counter row.
    ''' </summary>
    Public Const gstrPGMID As String = "MT2203"
    Public Const gstrVER As String = "Ver 1.0.0"
    Public gHeaderTitle As String = ""
    Public gstrAPL_PATH As String = ""
    ''' <summary>
    ''' Printing (gintPrintType 2) uses this name when anything but blanks is left after Trim.
    ''' Otherwise it prints to gstrIniプリンター.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    Public gint推移Type As Integer
    Public gintRituType As Integer
    ''' <summary>
    ''' mFrmRptPrint reads 1 as the viewer, 2 as the printer and 3 as a PDF file. Any other value
    ''' still runs the report, but it leaves an empty viewer open until the user closes it.
    ''' </summary>
    Public gintPrintType As Integer
    Public gintRbnFlag1 As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Wheat
    Public gcolFＣＳＶ As Color = Color.Black

    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String = ""
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String = ""
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String = ""
    Public gstrIniCSV_READ_PATH As String = ""
    Public gstrIniCSV_READ_PATHLast As String = ""
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String = ""
    Public gstrIniPDF_PATH As String = ""
    Public gstrIniLOG_PATH As String = ""
    Public gstrIniLOG As String = ""
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    ''' <summary>
    ''' This is the fallback printer: it is used whenever gstrPrinterNm is blank after Trim.
    ''' </summary>
    Public gstrIniプリンター As String = ""
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer

    ''' <summary>Header slot 1: the name that Load reads from the settings into gstrIni名称.</summary>
    Public ReadOnly Property gstrName As String
        Get
            ' gstrIni名称 is read on each call, so a change made after Load shows in the next header
            ' that asks for it.
            Return gstrIni名称
        End Get
    End Property
#End Region

    Public Sub Main()
        Application.EnableVisualStyles()
        Dim frmMain As New mFrmMT2203
        ' Mono ignores Close on a disabled form, and mFrmMT2203 stays disabled. This runs after the
        ' form's own Shown handler, once the dialog has closed, and ends the program as Close does.
        AddHandler frmMain.Shown, Sub()
                                      frmMain.Enabled = True
                                      frmMain.Close()
                                  End Sub
        ' Application.Run returns only once frmMain closes, which the Shown handler above forces.
        ' Main, and with it the program, therefore ends after the form's Shown work.
        Application.Run(frmMain)
    End Sub

    ''' <summary>The store's name from the store master; "" when it is not there.</summary>
    Public Function gFnc店舗名称取得(ByVal intTenpo As Integer) As String
        ' An unknown store gives no rows, so FirstOrDefault yields Nothing and the If in Fnc店舗名称取得
        ' turns that into "". The query runs on gobjTenpo's own mcnnMate, which must be set first.
        Return gobjTenpo.Fnc店舗名称取得(intTenpo)
    End Function

    ''' <summary>The class's name from the class master of the company; "" when it is not there.</summary>
    Public Function gFncクラス名称取得(ByVal intClass As Integer) As String
        ' The lookup and the "" for a missing class are left to gobjClass, a clsClass, which is
        ' not a clsMaster like the plain helpers above.
        Return gobjClass.Fncクラス名称取得(intClass)
    End Function

End Module
