' Produces a class sales trend report that sums quantity, sales amount and a ratio base by store
' and class over up to thirteen consecutive periods of days, weeks or closing months, and sends
' the result to a preview, a direct print, a PDF or a CSV file. Load opens or borrows the database
' connection, loads the XML screen definition into the shared item, checkbox, radio and header
' arrays, and builds the empty gdtbMain and gdtbTenpo tables. Shown hands those arrays to the
' gFrmプリント範囲 dialog and then blocks in it until it closes. Each function key the dialog raises
' arrives in gFrmプリント範囲_Out, which validates the choices, runs subプリント実行処理 to compute the date
' ranges and run the gFrm集計明細 extraction once per period, and then picks the output. Extracted
' rows are accumulated into gdtbMain keyed by store and class, with store 99999 holding the
' all-store total. For ratio type 3, the per-store totals gathered in gdtbTenpo replace the ratio
' base afterwards.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Xml.Serialization


Public Class mFrmMT2203

    ''' <summary>
    ''' True only when this form opened the MATE connection itself in Load. FormClosed closes the
    ''' connection only in that case, so a connection borrowed from elsewhere stays open for its
    ''' owner.
    ''' </summary>
    Dim mblnDBOpen As Boolean                   'ＤＢオープンフラグ
    ''' <summary>
    ''' Path of the screen definition relative to the application folder. subXml_画面定義_Read prefixes
    ''' gstrAPL_PATH to it, and Shown hands the same relative path to the dialog.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\MT2203_クラス売上推移表.xml"
    Dim mstrXml画面定義_File As String
    ''' <summary>
    ''' Used both to read the definition file and to write the default one, so a file created by
    ''' subXML_NoFile reads back with the same encoding on the next start.
    ''' </summary>
    Dim Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds each definition line of the file as one comma-separated string per member.
    ''' subXml_to_項目Data splits these strings into the shared arrays that the dialog and the outputs
    ''' read.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' A single serializer for XmlData serves both the read in subXml_画面定義_Read and the default
    ''' write in subXML_NoFile.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Row count of gdtbMain after the last extraction. Every output branch in gFrmプリント範囲_Out goes
    ''' on only when it is above zero, and subプリント実行処理 sets it on each run.
    ''' </summary>
    Dim mdecRec_Cnt As Decimal = 0              'Spread表示用件数
    Dim mdecRec_Cnt_M As Decimal = 0            'Spread表示用件数
    Dim mdecRec_Cnt_T As Decimal = 0            'Spread表示用件数
    Dim mTxtBox As NnsTextBox.NnsTextBox        '２０１１．０６．０１
    Dim mintTag As Integer                      '２０１１．０６．０３
    ''' <summary>
    ''' Raw command line captured in Load. It must be set before the definition is read, because
    ''' subXml_to_項目Data splits it into gudtCommandData at the end of the conversion.
    ''' </summary>
    Dim mstrCommand As String                   'テスト

#Region "定数"
    ''' <summary>
    ''' Function key numbers as the dialog raises them. gFrmプリント範囲_Out selects on these values, and
    ''' Shown configures the CntFP slots with the same numbers: 5 is labelled 表示, 6 即印字, 7 ＰＤＦ, 8
    ''' ＣＳＶ and 17 設定.
    ''' </summary>
    Const C_F終了 As Integer = 1
    Const C_F中止 As Integer = 3
    Const C_F印刷 As Integer = 5
    Const C_F即印刷 As Integer = 6
    Const C_FＰＤＦ As Integer = 7
    Const C_FＣＳＶ As Integer = 8
    Const C_F実行 As Integer = 12
    Const C_F担当 As Integer = 13
    Const C_F設定 As Integer = 17

    ''' <summary>
    ''' Indexes into gudt項目Data, one per definition line.
    ''' </summary>
    Const C_店舗 As Integer = 1
    Const C_年月 As Integer = 2
    Const C_日付 As Integer = 3
    Const C_大分 As Integer = 4
    Const C_分類 As Integer = 5
    Const C_部門 As Integer = 6
    Const C_仕入先 As Integer = 7
    Const C_メーカー As Integer = 8
    Const C_商品 As Integer = 9
    Const C_得意先 As Integer = 10
    Const C_担当者 As Integer = 11
    Const C_担当者変更 As Integer = 91
    Const C_クラス As Integer = 12
    Const C_委託 As Integer = 13
    Const C_レポート As Integer = 14
    Const C_レジ As Integer = 15
    ''' <summary>
    ''' Indexes into the checkbox and radio arrays. In the built-in definition, ラジオ2 carries the
    ''' period labels shown on the CSV head line and ラジオ3 the ratio labels used in the CSV title
    ''' row.
    ''' </summary>
    Const C_チェック1 As Integer = 1
    Const C_チェック2 As Integer = 2
    Const C_ラジオ1 As Integer = 1
    Const C_ラジオ2 As Integer = 2
    Const C_ラジオ3 As Integer = 3
    Const C_ヘッダー1 As Integer = 1
    Const C_ヘッダー2 As Integer = 2
    Const C_ヘッダー3 As Integer = 3
    Const C_ヘッダー4 As Integer = 4

    ''' <summary>
    ''' C_基本 = 0 is both the index of the title definition and the basic Bara type of the extraction.
    ''' </summary>
    Const C_基本 As Integer = 0
    Const C_バラ As Integer = 1
#End Region

#Region "プロジェクト構造体定義"

    ''' <summary>
    ''' Serialized shape of the definition file. Each member except Xmlプリンター holds one
    ''' comma-separated line whose element 0 is a placeholder. Xml名称 only names the columns of the
    ''' item lines and is never parsed, and Xmlプリンター is a plain printer name.
    ''' </summary>
    Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure
#End Region

    ''' <summary>
    ''' Writes the operator, the operator level and the last CSV folder back into the common
    ''' settings before psb共通終了 runs. This is how the operator chosen in the dialog and a CSV folder
    ''' picked this session carry over; for example, operator 42 is stored as "00042".
    ''' </summary>
    Private Sub mFrmMT2203_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()

        'DBオープン時
        If mblnDBOpen = True Then gobjCommDB.mcnnMate.Close()               'ＭＡＴＥデータベースクローズ

        ' The global references are cleared only after psb共通終了 and the connection close above,
        ' because both still go through gobjCommDB.
        gobjCommDB = Nothing
        gobjTenpo = Nothing         '２０１２．０５．１２
        gobjDbnri = Nothing         '２０１２．０５．１２
        gobjBunri = Nothing         '２０１２．０５．１２
        gobjBumon = Nothing         '２０１２．０５．１２
        gobjTanto = Nothing         '２０１２．０５．１２
        gobjSiire = Nothing         '２０１２．０５．１２
        gobjMaker = Nothing         '２０１２．０５．１２
        gobjRegmf = Nothing         '２０１２．０５．２２
        gobjSystm = Nothing         '２０１２．０５．２２
        gobjClass = Nothing         '２０１５．０６．０９
        gobjSNAME = Nothing         '２０１５．１１．１０
        gFrmMs_Get = Nothing        '２０１２．０５．１２
        gFrm集計明細 = Nothing      '２０１２．０５．１２
        gFrmプリント範囲 = Nothing  '２０１２．０５．１２
    End Sub

    ''' <summary>
    ''' Startup sequence: initialize the common layer, take or open the connection, hand it out,
    ''' copy the settings, read the definition and the system master, and build the tables. If the
    ''' common start or the database open fails, End terminates the process at once.
    ''' </summary>
    Private Sub mFrmMT2203_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' An existing open connection is reused and marked as not owned. Otherwise gobjCommDB
        ' opens one and this form owns it. In both cases mcnnMate and gobjCommDB.mcnnMate end up
        ' referring to the same connection.
        If mcnnMate.State = ConnectionState.Closed Then                             '２０１２．０５．１４
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate                                      '２０１２．０５．１３
                mblnDBOpen = True
            End If
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master helper and sub-form gets the same connection, so their queries run on it.
        ' This must happen before the system master read further down.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．１２
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．１２
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．１２
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．１２
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．１２
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．２２
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．２２
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate            '２０１５．０５．２１
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate              '２０１５．０５．２１
        gobjClass.mcnnMate = gobjCommDB.mcnnMate            '２０１５．０６．０９
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate            '２０１５．１１．１０
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．２２
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate            '２０１２．０５．２２
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate        '２０１２．０５．１２
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate         '２０１２．０５．１２
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate     '２０１２．０５．１２

        ' Hands the same gobjCommDB instance to each helper and to the print range dialog.
        gobjTenpo.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjDbnri.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjBunri.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjBumon.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjTanto.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjSiire.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjMaker.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjRegmf.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjSystm.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjSyohn.mobjcommDB = gobjCommDB                   '２０１２．０５．２２
        gobjKmf.mobjcommDB = gobjCommDB                     '２０１２．０５．２２
        gobjClass.mobjcommDB = gobjCommDB                   '２０１５．０６．０９
        gobjSNAME.mobjcommDB = gobjCommDB                   '２０１５．１１．１０
        gFrmプリント範囲.gobjCommDB = gobjCommDB            '２０１２．０５．２２

        gobjCommDB.pfcGetSysdate()                          'Oracleサーバの日付・時刻を取得する
        gintSTART_Date = gobjCommDB.mintSYSDATE             'ＰＧ開始日付（ＹＹＹＹＭＭＤＤ）
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time        'ＰＧ開始時刻（ＨＨＭＭＳＳ）

        ' Copies the start-up settings into globals. CInt, CLng and CBool raise an exception on a
        ' setting that is not numeric or boolean, which would stop Load at that line. glngIni担当者
        ' and gstrIniCSV_WRITE_PATHLast are the values that FormClosed later writes back.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)
        ' Must run before subXml_画面定義_Read, whose conversion step splits mstrCommand into
        ' gudtCommandData.
        mstrCommand = Command()                     'TEST

        ' Fills the shared item, checkbox, radio and header arrays that Shown passes to the
        ' dialog. If the file is missing, it is first created with the built-in defaults.
        subXml_画面定義_Read()

        ' Reads the system master for the configured company. Its HAJIME and SIME values go into
        ' gint期首 and gint締日, which sub日付範囲_Set hands to gobj日付管理 when it computes closing months.
        gobjSystm.subシステム_Clear_All()                           'システムマスター（当年度期首・締日を取得）
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' Both tables are built once per run here. The builders add columns, so calling them a
        ' second time on the same table would fail on duplicate column names.
        subMainDataTable_Set()              'クラス売上テーブル作成
        subTenpoDataTable_Set()             '計上金額テーブル作成

    End Sub

    ''' <summary>
    ''' Runs the whole dialog session: wires the dialog events, shares the definition arrays, sets
    ''' up the header and function keys, presets the choices, then blocks in ShowDialog and closes
    ''' this form when the dialog returns.
    ''' </summary>
    Private Sub FrmMT2203_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        With gFrmプリント範囲
            ' Frmプリント範囲_Out delivers each function key to gFrmプリント範囲_Out. Frmプリント範囲_ShownGo lets
            ' this form adjust focus once the dialog is visible.
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            .mstr画面定義_File = mstr画面定義_File

            ' Assigning an array variable shares the array rather than copying it. After these
            ' assignments the dialog and this form read and write the same command, checkbox,
            ' radio and item entries, so the check states set below and by subCommand_処理 are
            ' visible to both.
            ReDim .gudtCommandData(gudtCommandData.Length)               'ADD 2018/02/20
            .gudtCommandData = gudtCommandData                                      'ADD 2018/02/20

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data                                            '項目情報を移す
            ' The report title is element 17 (Memo1) of the title definition line, with trailing
            ' blanks and full-width spaces removed. It feeds the window caption, header slot 0,
            ' the CSV head line and the CSV and PDF file names.
            gHeaderTitle = Replace(gudt項目Data(C_基本).mstrMemo1.TrimEnd(), "　", "")

            ' The caption also drops half-width spaces and is prefixed with gstrPGMID.
            .Text = gstrPGMID & Replace(gHeaderTitle, " ", "")                            '２０１５．１０．０６

            ' Header slots 0 to 8 hold the title, name, version, and the store, terminal and
            ' operator captions with their numbers. Slot 11 is overwritten only when the
            ' definition names a printer.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle                                      'ヘッダーにプログラム名称をセット
            .CntHP.mcntHP_NAME(1) = gstrName                                        'ヘッダーに名称をセット
            .CntHP.mcntHP_NAME(2) = gstrVER                                         'ヘッダーにバージョンをセット
            .CntHP.mcntHP_NAME(3) = "店舗番号:"                                     'ヘッダーに店舗名称をセット
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")                     'ヘッダーに店舗番号をセット
            .CntHP.mcntHP_NAME(5) = "端末番号:"                                     'ヘッダーに端末名称をセット
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")                     'ヘッダーに端末番号をセット
            .CntHP.mcntHP_NAME(7) = "担当者:"                                       'ヘッダーに担当者名称をセット
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")                  'ヘッダーに担当者コードをセット
            ' A printer name from the definition file replaces header slot 11.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ' Key slots are set by number with an enable flag, a key label, a button caption and
            ' colours. Keys 3, 13 and 17 start disabled here, but the explicit Fkey assignments
            ' further down enable them in Fkey.
            .CntFP.mcntFP_Init()

            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示            '色設定（背景）　２０１１．０８．１１
            .CntFP.mcntFPcolFColor(5) = gcolF表示            '色設定（前景）　２０１１．０８．１１

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字          '色設定（背景）　２０１１．０８．１１
            .CntFP.mcntFPcolFColor(6) = gcolF即印字          '色設定（前景）　２０１１．０８．１１

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ          '色設定（背景）　２０１５．０５．０１
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ          '色設定（前景）　２０１５．０５．０１
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ          '色設定（背景）　２０１５．０５．０１
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ          '色設定（前景）　２０１５．０５．０１

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the 24 FUNC flags into the dialog's Fkey array, then draws the key bar in
            ' mode 1.
            For intI As Integer = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "#0")                     'ヘッダーに担当者コードをセット
            .CntHP.mcntHP_Disp()

            ' Keys 1, 3, 5 to 8, 13 and 17 are set to enabled in Fkey before subFkey_Function is
            ' called. Of these, gFrmプリント範囲_Out has cases for 1, 5 to 8 and 17.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True

            .subFkey_Function()

            ' A logon store of 99999 presets both boxes of the C_チェック1 group. Any other logon
            ' store presets only the first box.
            If gintIni処理店舗 = 99999 Then
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            Else
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = False
            End If
            ' The first options of ラジオ1 and ラジオ3 are preset here. ラジオ2 is preset by subCommand_処理
            ' from the command line.
            .gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True       'タイプ指定
            .gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True       'タイプ指定

            ' Must follow the array sharing above, because it writes into the dialog's radio data.
            subCommand_処理()           '２０１８．０２．２０

            ' The dialog is modal, and every report action runs inside its event callbacks. This
            ' form closes as soon as the dialog returns.
            .ShowDialog()
            Me.Close()
        End With
    End Sub

    ''' <summary>
    ''' Runs once the dialog is visible. For a specific logon store, the store field's ToTxtFlag is
    ''' cleared and the date From text is selected, so input starts at the date.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo()
        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrmプリント範囲.txt日付From.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Presets the period radio from the first command-line value, but only when the ラジオ2 group
    ''' is enabled (flag 1). Empty, non-numeric or zero selects option 3; 1 to 6 select that option; any
    ''' other number, including a negative one, selects option 6.
    ''' </summary>
    Private Sub subCommand_処理()                                                     '２０１８．０２．２０

        With gFrmプリント範囲

            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then          'ADD 2018/02/20
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                    Exit Sub
                End If

                If Not (IsNumeric(gudtCommandData(1).mstrConnand)) Then             '２０１８．０２．２０
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                    Exit Sub
                End If

                If CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                    Exit Sub
                End If

                ' CInt rounds a fractional value before the Select, using round-half-to-even. So
                ' "2.5" selects option 2, and "4.7" selects option 5.
                Select Case CInt(gudtCommandData(1).mstrConnand)                  'ADD 2018/02/20
                    Case 1
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True
                    Case 2
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
                    Case 3
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                    Case 4
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True
                    Case 5
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True
                    Case 6
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    Case Else
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                End Select
            End If

        End With
    End Sub

    Private Sub subＣＳＶ書出処理()                                     'フォルダ及びデータ抽出条件の設定

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                       'ファイル出力中です。メッセージ編集
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"                                      'タイトル設定
        ' When gintIniCSV_WRITE_Last is 1, the save dialog starts in the folder used last time.
        ' That folder is updated after a successful export and saved by FormClosed.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast                                                                           'ＣＳＶ保存先（前回引継）
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH                                                                               'ＣＳＶ保存先
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"                             'ＣＳＶファイル名
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"                                                                            'フィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"                                                                                            'フィルター（判断用）

        gobjCommDB.pfcCSV_Write_Main()                                                      'ＣＳＶファイル書き出し共通処理

        ' Status 0 goes on to writing. Status 1 shows message 21, status 2 shows message 22, and
        ' any other value shows message 20. If the head or item writer fails, it shows its own
        ' message box, and only message 26 stays on the bar.
        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status                       'ステータス

        If intStatus = 0 Then
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Item() = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                      'ファイル出力しました。メッセージ編集
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    ' The path is remembered only after both writers succeed, so a failed export
                    ' keeps the previous folder.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path                                                           '変更されたパスを設定（前回引継）
                End If
            End If
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                         'メッセージ編集
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                         '処理を中止しました。メッセージ編集
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                         'ファイル書き込みエラーです。メッセージ編集
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If

    End Sub

    ''' <summary>
    ''' First CSV line: the title, the program id in parentheses, and, for period types 1 to 4, the
    ''' matching ラジオ2 label in brackets. With the built-in definition and type 2 this is
    ''' "クラス別売上推移表(&lt;id&gt;)[前１２週]". Any other type adds no bracket. Returns True only when this
    ''' line and the title row are both written.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean                                     'CSVファイル書き込み（ヘッダー部）

        Dim strData As String = ""
        strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")"

        Select Case gint推移Type
            Case 1
                strData = strData & "[" & gudtラジオボックス項目Data(C_ラジオ2).mstrchkNm1.Trim & "]"
            Case 2
                strData = strData & "[" & gudtラジオボックス項目Data(C_ラジオ2).mstrchkNm2.Trim & "]"
            Case 3
                strData = strData & "[" & gudtラジオボックス項目Data(C_ラジオ2).mstrchkNm3.Trim & "]"
            Case 4
                strData = strData & "[" & gudtラジオボックス項目Data(C_ラジオ2).mstrchkNm4.Trim & "]"
        End Select

        ' The head line passes False as the second argument to pfcCSV_Write_Item, while the title
        ' and data lines pass True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData) = True Then                             '共通ヘッダー（１行目）
            If fncCSV_Write_Title() = True Then                                             'CSVファイル書き込み（タイトル行）
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1)                                                                                                                       'ファイル書き込みエラーです。メッセージ編集
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Title row: four captions from header line B, then three columns per period from oldest to
    ''' newest. These are the quantity caption (Nm15 of line A), the amount caption (Nm17 of line A)
    ''' and the ラジオ3 label of the chosen ratio type. Daily periods are prefixed with their end date
    ''' only, and other periods with "start-end".
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean                                    'CSVファイル書き込み（タイトル見出し行）

        Dim intI As Integer
        Dim intMAX As Integer
        Dim strDataWk As String = ""

        ' Type 4 writes periods 11 down to 0, giving 12 periods and 4 + 12 × 3 = 40 columns. Other
        ' types write periods 12 down to 0, giving 13 periods and 43 columns. This matches
        ' fncCSV_Write_Item, which skips the _12 columns for type 4.
        If gint推移Type = 4 Then        '２０１６．１０．２７
            intMAX = 11
        Else
            intMAX = 12
        End If
        With gudt帳票ヘッダー項目Data(C_ヘッダー2)
            strDataWk = strDataWk & .mstrHeaderNm1 & ","        '店舗
            strDataWk = strDataWk & .mstrHeaderNm2 & ","        '店舗名称
            strDataWk = strDataWk & .mstrHeaderNm3 & ","        'クラス
            strDataWk = strDataWk & .mstrHeaderNm4 & ","        'クラス名称

            If gint推移Type = 1 Then
                For intI = intMAX To 0 Step -1
                    ' Formatting the yyyyMMdd integer with "0000/00/00" places slashes between the
                    ' year, month and day digits.
                    strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm15 & ","
                    strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm17 & ","
                    ' Only ratio types 1 to 4 add a ratio caption for the period.
                    Select Case gintRituType
                        Case 1
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm1 & ","
                        Case 2
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm2 & ","
                        Case 3
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm3 & ","
                        Case 4
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm4 & ","
                    End Select
                Next
            Else
                For intI = intMAX To 0 Step -1
                    strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm15 & ","
                    strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudt帳票ヘッダー項目Data(C_ヘッダー1).mstrHeaderNm17 & ","
                    Select Case gintRituType
                        Case 1
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm1 & ","
                        Case 2
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm2 & ","
                        Case 3
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm3 & ","
                        Case 4
                            strDataWk = strDataWk & Format(gudtDataHani(intI).intDate_S, "0000/00/00") & "-" & Format(gudtDataHani(intI).intDate_E, "0000/00/00") & "_" & gudtラジオボックス項目Data(C_ラジオ3).mstrchkNm4 & ","
                    End Select
                Next
            End If
        End With

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strDataWk) = True Then             'タイトル1行目
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1)                                                                  'ファイル書き込みエラーです。メッセージ編集
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes one CSV line per gdtbMain row, in the sorted order set by subプリント実行処理. The progress
    ''' bar maximum is the row count, and it advances once per row. Returns True unless a write
    ''' fails; on failure, message 20 appears in a box and the remaining rows are skipped.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean                                     'CSVファイル書き込み（データ行）

        Dim intCol_Cnt As Integer = gdtbMain.Columns.Count
        Dim intRow_Cnt As Integer = 0

        With gFrmプリント範囲
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRow_Cnt
        End With

        Dim strData As String
        ' Assigning the function name sets the default result, so an empty table also returns
        ' True.
        fncCSV_Write_Item = True

        For Each dtrowData As DataRow In gdtbMain.Rows
            intRow_Cnt = intRow_Cnt + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRow_Cnt
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            strData = ""
            ' Store 99999 is the all-store total row built in subRowData_Syori. It gets an empty
            ' store code and the caption 店舗合計 instead of a looked-up store name.
            If CInt(dtrowData("TENPO")) = 99999 Then
                strData = strData & ","
                strData = strData & "店舗合計,"
            Else
                strData = strData & dtrowData("TENPO").ToString & ","
                strData = strData & gFnc店舗名称取得(CInt(dtrowData("TENPO"))) & ","
            End If
            strData = strData & dtrowData("CLASS").ToString & ","
            strData = strData & gFncクラス名称取得(CInt(dtrowData("CLASS"))) & ","
            ' For type 4, the oldest block (_12) is left out so the columns line up with the
            ' 12-period title row.
            If gint推移Type <> 4 Then       '２０１６．１０．２７
                strData = strData & dtrowData("KOSU_12").ToString & ","                '部門数量
                strData = strData & dtrowData("URKEI_12").ToString & ","               '部門金額

                ' This ratio rule repeats for every period block. If the amount or YOSAN is zero,
                ' the cell is "0", which also avoids a division by zero. Ratio type 1 writes YOSAN
                ' / URKEI × 100, where YOSAN holds sales minus URIALL_DKEI; other types write
                ' URKEI / YOSAN × 100. Example, type 1: URKEI 1000 and YOSAN 300 give 30.00.
                ' Example, type 2: this year's 1200 against last year's 1000 gives 120.00.
                If CDec(dtrowData("URKEI_12")) = 0 Or CDec(dtrowData("YOSAN_12")) = 0 Then
                    strData = strData & Format(0, "###0") & ","
                ElseIf gintRituType = 1 Then
                    strData = strData & Format(CDec(dtrowData("YOSAN_12")) / CDec(dtrowData("URKEI_12")) * 100, "###0.00") & ","      '粗利率 %
                Else
                    strData = strData & Format(CDec(dtrowData("URKEI_12")) / CDec(dtrowData("YOSAN_12")) * 100, "###0.00") & ","     '（今年度/昨年度）*100
                End If
            End If

            ' The blocks run from _11 down to the unsuffixed current period, oldest first, in the
            ' same order as the title row.
            strData = strData & dtrowData("KOSU_11").ToString & ","         '部門数量
            strData = strData & dtrowData("URKEI_11").ToString & ","        '部門金額

            If CDec(dtrowData("URKEI_11")) = 0 Or CDec(dtrowData("YOSAN_11")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_11")) / CDec(dtrowData("URKEI_11")) * 100, "###0.00") & ","      '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_11")) / CDec(dtrowData("YOSAN_11")) * 100, "###0.00") & ","     '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_10").ToString & ","         '部門数量
            strData = strData & dtrowData("URKEI_10").ToString & ","        '部門金額

            If CDec(dtrowData("URKEI_10")) = 0 Or CDec(dtrowData("YOSAN_10")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_10")) / CDec(dtrowData("URKEI_10")) * 100, "###0.00") & ","      '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_10")) / CDec(dtrowData("YOSAN_10")) * 100, "###0.00") & ","     '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_9").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_9").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_9")) = 0 Or CDec(dtrowData("YOSAN_9")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_9")) / CDec(dtrowData("URKEI_9")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_9")) / CDec(dtrowData("YOSAN_9")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_8").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_8").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_8")) = 0 Or CDec(dtrowData("YOSAN_8")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_8")) / CDec(dtrowData("URKEI_8")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_8")) / CDec(dtrowData("YOSAN_8")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_7").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_7").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_7")) = 0 Or CDec(dtrowData("YOSAN_7")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_7")) / CDec(dtrowData("URKEI_7")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_7")) / CDec(dtrowData("YOSAN_7")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_6").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_6").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_6")) = 0 Or CDec(dtrowData("YOSAN_6")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_6")) / CDec(dtrowData("URKEI_6")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_6")) / CDec(dtrowData("YOSAN_6")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_5").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_5").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_5")) = 0 Or CDec(dtrowData("YOSAN_5")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_5")) / CDec(dtrowData("URKEI_5")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_5")) / CDec(dtrowData("YOSAN_5")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_4").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_4").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_4")) = 0 Or CDec(dtrowData("YOSAN_4")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_4")) / CDec(dtrowData("URKEI_4")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_4")) / CDec(dtrowData("YOSAN_4")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_3").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_3").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_3")) = 0 Or CDec(dtrowData("YOSAN_3")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_3")) / CDec(dtrowData("URKEI_3")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_3")) / CDec(dtrowData("YOSAN_3")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_2").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_2").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_2")) = 0 Or CDec(dtrowData("YOSAN_2")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_2")) / CDec(dtrowData("URKEI_2")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_2")) / CDec(dtrowData("YOSAN_2")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            strData = strData & dtrowData("KOSU_1").ToString & ","          '部門数量
            strData = strData & dtrowData("URKEI_1").ToString & ","         '部門金額

            If CDec(dtrowData("URKEI_1")) = 0 Or CDec(dtrowData("YOSAN_1")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN_1")) / CDec(dtrowData("URKEI_1")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI_1")) / CDec(dtrowData("YOSAN_1")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            ' The unsuffixed columns hold period 0, the period that contains the base date.
            strData = strData & dtrowData("KOSU").ToString & ","            '部門数量
            strData = strData & dtrowData("URKEI").ToString & ","           '部門金額

            If CDec(dtrowData("URKEI")) = 0 Or CDec(dtrowData("YOSAN")) = 0 Then
                strData = strData & Format(0, "###0") & ","
            ElseIf gintRituType = 1 Then
                strData = strData & Format(CDec(dtrowData("YOSAN")) / CDec(dtrowData("URKEI")) * 100, "###0.00") & ","       '粗利率 %
            Else
                strData = strData & Format(CDec(dtrowData("URKEI")) / CDec(dtrowData("YOSAN")) * 100, "###0.00") & ","      '（今年度/昨年度）*100
            End If

            ' A failed write stops the loop and returns False right away.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = False Then
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1)                                                                                                 'ファイル書き込みエラーです。メッセージ編集
                End With
                Return False
            End If
        Next

    End Function

    ''' <summary>
    ''' Loads the definition from the path under the application folder. When the file is missing,
    ''' subXML_NoFile writes the built-in defaults first. On any exception while deserializing or
    ''' converting, message 90 is shown and the form is closed, and the item arrays may be left
    ''' partly filled.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If File.Exists(mstrXml画面定義_File) Then
            Dim objsr As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' The conversion runs inside the Try block. A malformed number in any line, where
                ' CInt, CLng or CBool fails, or a line with too few elements, also lands in the
                ' Catch below.
                mXml画面定義 = CType(serializer.Deserialize(objsr), XmlData)
                objsr.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then MsgBox(.mstrMsg_1)                                                 'xml定義ファイルを読込中にエラーが発生しました。メッセージ編集
                End With
                objsr.Close()
                Me.Close()
            End Try
        Else
            subXML_NoFile()
            subXml_to_項目Data()

        End If
    End Sub

    ''' <summary>
    ''' Built-in definition. Each item line follows the column order named in Xml名称, with element 0
    ''' as a placeholder, and Memo1 of the title line holds the report title. It is written to the
    ''' definition path in Shift_JIS, so the next start reads it from disk.
    ''' </summary>
    Private Sub subXML_NoFile()

        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,クラス別売上推移表                                            ,                  ,"
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0176,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0202,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0234,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0286,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:         ,0000,006,0220,0336,0000,0000,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0234,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

        '２０１５．０６．０２
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0498,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"

        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0001,009,0220,0234,0003,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0554,0000,0000,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0582,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Checkbox and radio lines contain a flag, a group caption, X, Y, width and height,
        ' followed by six option blocks of flag, X, Y and label. The first four labels of ラジオ2 are
        ' the period names used on the CSV head line, and those of ラジオ3 are the ratio names used
        ' in the CSV title row.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        mXml画面定義.Xmlラジオ1 = "　Dummy,0,プリント明細,220,480,590,062,1,152,024,部門別  ,1,388,024,分類別  ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,期間指定    ,010,114,200,200,1,040,040,前１２日,1,040,080,前１２週,1,040,120,前１２月,1,040,160,本年度　,0,060,200,年　次  ,0,060,240,期間指定,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,1,タイプ指定  ,010,336,200,205,1,040,040,粗利率  ,1,040,080,昨年比  ,1,040,120,構成比  ,0,040,160,予算比  ,0,060,200,年　次  ,0,060,240,期間指定,"

        ' Header line A supplies the quantity and amount captions at elements 15 and 17. Line B
        ' supplies the store, store name, class and class name captions at elements 1 to 4.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,月,月,月,月,月,月,月,月,月,月,月,月,当月,部門,数量,部門名称,金額,粗利率,昨年比,構成比,予算比,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,店舗,店舗名称,クラス,クラス名称,分類,分類名称,部門,部門名称,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門名称,金額　,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,        ,達成率,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        ' Append is False, so any existing file at the path is replaced with the full serialized
        ' structure.
        Dim strw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(strw, mXml画面定義)
        strw.Close()

    End Sub

    ''' <summary>
    ''' Splits each definition line on commas and passes it to the converter for its kind, at the
    ''' index given by its C_ constant. After the definition lines, it stores the printer name and
    ''' splits the command line.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim strData() As String

        gudt項目Data(C_基本).mintHome = C_レポート
        strData = Split(mXml画面定義.Xmlタイトル, ",")                   'タイトル
        sub各項目定義変換処理(strData, C_基本)

        strData = Split(mXml画面定義.Xml店舗, ",")                     '店舗
        sub各項目定義変換処理(strData, C_店舗)
        strData = Split(mXml画面定義.Xml年月, ",")                     '年月
        sub各項目定義変換処理(strData, C_年月)
        strData = Split(mXml画面定義.Xml日付, ",")                    '日付
        sub各項目定義変換処理(strData, C_日付)
        strData = Split(mXml画面定義.Xml大分類, ",")                   '大分類
        sub各項目定義変換処理(strData, C_大分)
        strData = Split(mXml画面定義.Xml分類, ",")                    '分類
        sub各項目定義変換処理(strData, C_分類)
        strData = Split(mXml画面定義.Xml部門, ",")                    '部門
        sub各項目定義変換処理(strData, C_部門)
        strData = Split(mXml画面定義.Xml仕入先, ",")                   '仕入先
        sub各項目定義変換処理(strData, C_仕入先)
        strData = Split(mXml画面定義.Xmlメーカー, ",")                 'メーカー
        sub各項目定義変換処理(strData, C_メーカー)
        strData = Split(mXml画面定義.Xml商品, ",")                    '商品
        sub各項目定義変換処理(strData, C_商品)
        strData = Split(mXml画面定義.Xml得意先, ",")                   '得意先
        sub各項目定義変換処理(strData, C_得意先)
        strData = Split(mXml画面定義.Xml担当者, ",")                   '担当者
        sub各項目定義変換処理(strData, C_担当者)
        strData = Split(mXml画面定義.Xmlクラス, ",")                   'クラス
        sub各項目定義変換処理(strData, C_クラス)
        strData = Split(mXml画面定義.Xml委託, ",")                    '委託
        sub各項目定義変換処理(strData, C_委託)

        strData = Split(mXml画面定義.Xmlレポート, ",")                  'レポート番号
        sub各項目定義変換処理(strData, C_レポート)

        strData = Split(mXml画面定義.Xmlレジ, ",")                    'レジ
        sub各項目定義変換処理(strData, C_レジ)

        strData = Split(mXml画面定義.Xmlチェック1, ",")                  'チェックボックス1
        subチェックボックス定義変換処理(strData, C_チェック1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")                  'チェックボックス2
        subチェックボックス定義変換処理(strData, C_チェック2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")                  'ラジオボックス1
        subラジオボックス定義変換処理(strData, C_ラジオ1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")                  'ラジオボックス2
        subラジオボックス定義変換処理(strData, C_ラジオ2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")                  'ラジオボックス3
        subラジオボックス定義変換処理(strData, C_ラジオ3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")              '帳票ヘッダーラインA
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")              '帳票ヘッダーラインB
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")              '帳票ヘッダーラインC
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")              '帳票ヘッダーラインD
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        ' The printer name stays a plain string. Shown also places it in header slot 11 when it is
        ' not empty.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Splitting an empty command line gives one empty element, so gudtCommandData(1) becomes
        ' an empty string, which subCommand_処理 treats as no value.
        strData = Split(mstrCommand, ",")                                 'TEST
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Copies the first five comma-separated values into gudtCommandData(1) to (5). Values after
    ''' the fifth are dropped, and slots without a value keep what they held. For example, "2,abc"
    ''' sets slot 1 to "2" and slot 2 to "abc".
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)   'TEST

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next intI

    End Sub

    ''' <summary>
    ''' Element n of the header line goes into mstrHeaderNm n.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, intI As Integer)
        ' The split line must have at least 31 elements. A shorter line raises an index error,
        ' which subXml_画面定義_Read reports as message 90.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)       '帳票ヘッダーNm20
            .mstrHeaderNm21 = strData(21)       '帳票ヘッダーNm21
            .mstrHeaderNm22 = strData(22)       '帳票ヘッダーNm22
            .mstrHeaderNm23 = strData(23)       '帳票ヘッダーNm23
            .mstrHeaderNm24 = strData(24)       '帳票ヘッダーNm24
            .mstrHeaderNm25 = strData(25)       '帳票ヘッダーNm25
            .mstrHeaderNm26 = strData(26)       '帳票ヘッダーNm26
            .mstrHeaderNm27 = strData(27)       '帳票ヘッダーNm27
            .mstrHeaderNm28 = strData(28)       '帳票ヘッダーNm28
            .mstrHeaderNm29 = strData(29)       '帳票ヘッダーNm29
            .mstrHeaderNm30 = strData(30)        '帳票ヘッダーNm30
        End With
    End Sub

    ''' <summary>
    ''' Layout is element 1 flag, 2 group caption, 3 to 6 position and size, then six blocks of four
    ''' from element 7: enabled flag, X, Y, label.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, intI As Integer)
        ' CBool turns "1" and "0" into True and False, and CInt accepts zero-padded text such as
        ' "062". The line must split into at least 31 elements.
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)
        End With
    End Sub

    ''' <summary>
    ''' Uses the same element layout as the checkbox lines. The option labels later become the CSV
    ''' period and ratio captions.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)
        End With
    End Sub

    ''' <summary>
    ''' Element n (1 to 18) fills the field named in column n of the Xml名称 header line, and element
    ''' 0 is ignored. InitFrom and InitTo use CLng because limits such as 0999999999999 for 商品
    ''' exceed the Integer range.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, intI As Integer)
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = CInt(strData(12))
            .mlngInitFrom = CLng(strData(13))
            .mlngInitTo = CLng(strData(14))
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With
    End Sub

    ''' <summary>
    ''' Main table: a composite key of TENPO and CLASS, then KOSU, URKEI and YOSAN for periods _1 to
    ''' _12, plus unsuffixed columns for period 0, all Decimal.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        Dim colwk(1) As DataColumn          '２０１８．０３．０２

        gdtbMain.Clear()                                                                                                                    '２０１２．０６．０７

        '売上テーブル作成
        colwk(0) = gdtbMain.Columns.Add("TENPO", System.Type.GetType("System.Int32"))                                                       '２０１８．０３．０２
        colwk(1) = gdtbMain.Columns.Add("CLASS", System.Type.GetType("System.Int32"))

        ' DefaultValue 0 makes every new row start at zero, so subMain_Update can add with CDec
        ' without hitting DBNull.
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("CLASS").DefaultValue = 0

        ' Rows.Find in subRowData_Syori relies on this composite key. Adding a second row with the
        ' same store and class would raise a constraint error, which is why a row is inserted only
        ' when Find returns Nothing.
        gdtbMain.PrimaryKey = colwk                                                                                                         '２０１８．０３．０２

        gdtbMain.Columns.Add("KOSU_1", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_1").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_1", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_1").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_1", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_1").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_2", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_2").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_2", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_2").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_2", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_2").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_3", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_3").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_3", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_3").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_3", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_3").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_4", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_4").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_4", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_4").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_4", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_4").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_5", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_5").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_5", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_5").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_5", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_5").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_6", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_6").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_6", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_6").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_6", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_6").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_7", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_7").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_7", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_7").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_7", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_7").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_8", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_8").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_8", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_8").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_8", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_8").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_9", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_9").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_9", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_9").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_9", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_9").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_10", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_10").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_10", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_10").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_10", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_10").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_11", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_11").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_11", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_11").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_11", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_11").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU_12", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU_12").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI_12", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI_12").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN_12", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN_12").DefaultValue = 0

        gdtbMain.Columns.Add("KOSU", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("YOSAN", System.Type.GetType("System.Decimal"))
        gdtbMain.Columns("YOSAN").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Per-store totals for ratio type 3: TOTAL for period 0 and TOTAL_1 to TOTAL_12, keyed by
    ''' TENPO alone and defaulting to 0.
    ''' </summary>
    Private Sub subTenpoDataTable_Set()
        Dim colwk(0) As DataColumn      '２０１８．０３．０２

        gdtbTenpo.Clear()                                                                                                                    '２０１２．０６．０７

        '売上テーブル作成
        colwk(0) = gdtbTenpo.Columns.Add("TENPO", System.Type.GetType("System.Int32"))                                                       '２０１８．０３．０２
        gdtbTenpo.Columns("TENPO").DefaultValue = 0
        gdtbTenpo.PrimaryKey = colwk                                                                                                         '２０１８．０３．０２

        gdtbTenpo.Columns.Add("TOTAL_1", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_1").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_2", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_2").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_3", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_3").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_4", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_4").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_5", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_5").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_6", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_6").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_7", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_7").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_8", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_8").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_9", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_9").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_10", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_10").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_11", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_11").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL_12", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL_12").DefaultValue = 0

        gdtbTenpo.Columns.Add("TOTAL", System.Type.GetType("System.Decimal"))
        gdtbTenpo.Columns("TOTAL").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Passes every row of the extraction's gudtOutTable_1 to subRowData_Syori. intMode 1 is the
    ''' current-year pass and 2 the prior-year pass; Type is the period index 0 to 12.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intMode As Integer, ByVal Type As Integer)
        Dim intI As Integer
        Dim intMAX As Integer

        With gFrm集計明細
            intMAX = .gudtOutTable_1.Rows.Count

            For intI = 0 To intMAX - 1
                subRowData_Syori(intMode, Type, .gudtOutTable_1.Rows(intI))
            Next

        End With

    End Sub

    ''' <summary>
    ''' Accumulates one extracted row. It loads gItemData from the row, adds it to gdtbMain under
    ''' its own store when the per-store box is on, and adds it again under store 99999 when the
    ''' all-store box is on. For ratio type 3 it also adds the sales into gdtbTenpo under the same
    ''' store key.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intMode As Integer, ByVal intTYpe As Integer, ByVal dROW As DataRow)
        Dim pkey(1) As Object
        Dim pkeyTENPO(0) As Object      '２０１８．０３．０２
        Dim decYosan As Decimal = 0

        gItemData.intTENPO = CInt(dROW("GTENPO"))
        gItemData.intCLASS = CInt(dROW("GCLASS"))
        ' Mode 1 reads quantity and sales and sets the ratio base by gintRituType: type 1 uses
        ' sales minus URIALL_DKEI, type 2 uses zero (filled later by the prior-year pass), type 3
        ' uses the sales itself (later replaced from gdtbTenpo), and type 4 uses YOS_T_URKEI. Mode
        ' 2 sets only the base, to the prior-year sales. In mode 2 decKosu and decUrkei keep the
        ' previous row's values, but mode 2 updates only YOSAN and runs only for type 2, while
        ' gdtbTenpo is used only for type 3.
        If intMode = 1 Then
            gItemData.decKosu = CDec(dROW("URIALL_KOSU"))
            gItemData.decUrkei = CDec(dROW("URIALL_URKEI"))
            Select Case gintRituType
                Case 1      '粗利率      '粗利率・・・（予算−代替）/予算
                    gItemData.decYosan = CDec(dROW("URIALL_URKEI")) - CDec(dROW("URIALL_DKEI"))
                Case 2      '昨年比      '数量・金額・率の計算・・・空白
                    gItemData.decYosan = 0
                Case 3      '構成比      '数量・金額・率の計算・・・売上/予算
                    gItemData.decYosan = gItemData.decUrkei
                Case 4
                    gItemData.decYosan = CDec(dROW("YOS_T_URKEI"))
            End Select
        Else
            gItemData.decYosan = CDec(dROW("URIALL_URKEI"))
        End If

        If gblnItemTenpo = True Then
            pkey(0) = gItemData.intTENPO                '店舗
            pkey(1) = gItemData.intCLASS                '分類
            ' A miss inserts a new zeroed row, and a hit adds into the existing row, so several
            ' source rows for the same store and class sum into one.
            Dim drowFind As DataRow = gdtbMain.Rows.Find(pkey)
            If drowFind Is Nothing Then
                '分類が存在しない場合、追加する
                Call subMain_Insert(intMode, intTYpe)
            Else
                '分類が存在する場合、更新処理
                Call subMain_Update(intMode, intTYpe, drowFind)
            End If

            '店舗別計上金額テーブルを作成()
            If gintRituType = 3 Then
                ' For type 3, sales are also totalled per store, so each store's all-class sales
                ' can serve as the share base.
                pkeyTENPO(0) = gItemData.intTENPO           '店舗
                Dim drowFindTenpo As DataRow = gdtbTenpo.Rows.Find(pkeyTENPO)
                If drowFindTenpo Is Nothing Then
                    '計上テーブルが存在しない場合、追加する
                    Call subTenpo_Insert(intTYpe)
                Else
                    '計上テーブルが存在する場合、更新処理
                    Call subTenpo_Update(intTYpe, drowFindTenpo)
                End If
            End If
        End If


        ' intTENPO is overwritten here, so this block must stay after the per-store block. Example
        ' with both boxes on: a row for store 3, class 10 with sales 500 adds 500 to (3, 10) and
        ' 500 to (99999, 10).
        If gblnAllTenpo = True Then
            gItemData.intTENPO = 99999                '店舗
            pkey(0) = gItemData.intTENPO                '店舗
            pkey(1) = gItemData.intCLASS                '分類
            Dim drowFind As DataRow = gdtbMain.Rows.Find(pkey)
            If drowFind Is Nothing Then
                '分類が存在しない場合、追加する
                Call subMain_Insert(intMode, intTYpe)
            Else
                '分類が存在する場合、更新処理
                Call subMain_Update(intMode, intTYpe, drowFind)
            End If

            '店舗別計上金額テーブルを作成()
            If gintRituType = 3 Then
                pkeyTENPO(0) = gItemData.intTENPO           '店舗
                Dim drowFindTenpo As DataRow = gdtbTenpo.Rows.Find(pkeyTENPO)
                If drowFindTenpo Is Nothing Then
                    '計上テーブルが存在しない場合、追加する
                    Call subTenpo_Insert(intTYpe)
                Else
                    '計上テーブルが存在する場合、更新処理
                    Call subTenpo_Update(intTYpe, drowFindTenpo)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a row whose columns start at their zero defaults and whose key comes from gItemData.
    ''' It fills the row through subMain_Update and adds it to the table only once the values are in
    ''' place.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intMode As Integer, ByVal intType As Integer)

        Dim drowNew As DataRow = gdtbMain.NewRow()

        drowNew("TENPO") = gItemData.intTENPO
        drowNew("CLASS") = gItemData.intCLASS

        subMain_Update(intMode, intType, drowNew)

        gdtbMain.Rows.Add(drowNew)

    End Sub

    ''' <summary>
    ''' intType is the period index 0 to 12 from the extraction loop. 0 feeds the unsuffixed
    ''' current-period columns, 1 feeds _1, and so on up to 12 feeding _12. An index outside 0 to 12
    ''' is silently ignored.
    ''' </summary>
    Private Sub subMain_Update(ByVal intMode As Integer, ByVal intType As Integer, ByVal rowFind As DataRow)

        If intMode = 1 Then
            Select Case intType
                Case 0
                    rowFind("KOSU") = CDec(rowFind("KOSU")) + gItemData.decKosu
                    rowFind("URKEI") = CDec(rowFind("URKEI")) + gItemData.decUrkei
                    rowFind("YOSAN") = CDec(rowFind("YOSAN")) + gItemData.decYosan

                Case 1
                    rowFind("KOSU_1") = CDec(rowFind("KOSU_1")) + gItemData.decKosu
                    rowFind("URKEI_1") = CDec(rowFind("URKEI_1")) + gItemData.decUrkei
                    rowFind("YOSAN_1") = CDec(rowFind("YOSAN_1")) + gItemData.decYosan

                Case 2
                    rowFind("KOSU_2") = CDec(rowFind("KOSU_2")) + gItemData.decKosu
                    rowFind("URKEI_2") = CDec(rowFind("URKEI_2")) + gItemData.decUrkei
                    rowFind("YOSAN_2") = CDec(rowFind("YOSAN_2")) + gItemData.decYosan

                Case 3
                    rowFind("KOSU_3") = CDec(rowFind("KOSU_3")) + gItemData.decKosu
                    rowFind("URKEI_3") = CDec(rowFind("URKEI_3")) + gItemData.decUrkei
                    rowFind("YOSAN_3") = CDec(rowFind("YOSAN_3")) + gItemData.decYosan

                Case 4
                    rowFind("KOSU_4") = CDec(rowFind("KOSU_4")) + gItemData.decKosu
                    rowFind("URKEI_4") = CDec(rowFind("URKEI_4")) + gItemData.decUrkei
                    rowFind("YOSAN_4") = CDec(rowFind("YOSAN_4")) + gItemData.decYosan

                Case 5
                    rowFind("KOSU_5") = CDec(rowFind("KOSU_5")) + gItemData.decKosu
                    rowFind("URKEI_5") = CDec(rowFind("URKEI_5")) + gItemData.decUrkei
                    rowFind("YOSAN_5") = CDec(rowFind("YOSAN_5")) + gItemData.decYosan

                Case 6
                    rowFind("KOSU_6") = CDec(rowFind("KOSU_6")) + gItemData.decKosu
                    rowFind("URKEI_6") = CDec(rowFind("URKEI_6")) + gItemData.decUrkei
                    rowFind("YOSAN_6") = CDec(rowFind("YOSAN_6")) + gItemData.decYosan

                Case 7
                    rowFind("KOSU_7") = CDec(rowFind("KOSU_7")) + gItemData.decKosu
                    rowFind("URKEI_7") = CDec(rowFind("URKEI_7")) + gItemData.decUrkei
                    rowFind("YOSAN_7") = CDec(rowFind("YOSAN_7")) + gItemData.decYosan

                Case 8
                    rowFind("KOSU_8") = CDec(rowFind("KOSU_8")) + gItemData.decKosu
                    rowFind("URKEI_8") = CDec(rowFind("URKEI_8")) + gItemData.decUrkei
                    rowFind("YOSAN_8") = CDec(rowFind("YOSAN_8")) + gItemData.decYosan

                Case 9
                    rowFind("KOSU_9") = CDec(rowFind("KOSU_9")) + gItemData.decKosu
                    rowFind("URKEI_9") = CDec(rowFind("URKEI_9")) + gItemData.decUrkei
                    rowFind("YOSAN_9") = CDec(rowFind("YOSAN_9")) + gItemData.decYosan

                Case 10
                    rowFind("KOSU_10") = CDec(rowFind("KOSU_10")) + gItemData.decKosu
                    rowFind("URKEI_10") = CDec(rowFind("URKEI_10")) + gItemData.decUrkei
                    rowFind("YOSAN_10") = CDec(rowFind("YOSAN_10")) + gItemData.decYosan

                Case 11
                    rowFind("KOSU_11") = CDec(rowFind("KOSU_11")) + gItemData.decKosu
                    rowFind("URKEI_11") = CDec(rowFind("URKEI_11")) + gItemData.decUrkei
                    rowFind("YOSAN_11") = CDec(rowFind("YOSAN_11")) + gItemData.decYosan

                Case 12
                    rowFind("KOSU_12") = CDec(rowFind("KOSU_12")) + gItemData.decKosu
                    rowFind("URKEI_12") = CDec(rowFind("URKEI_12")) + gItemData.decUrkei
                    rowFind("YOSAN_12") = CDec(rowFind("YOSAN_12")) + gItemData.decYosan

            End Select
        Else
            ' In mode 2 only the period's YOSAN column receives the prior-year sales; quantity and
            ' sales are left untouched.
            Select Case intType
                Case 0
                    rowFind("YOSAN") = CDec(rowFind("YOSAN")) + gItemData.decYosan

                Case 1
                    rowFind("YOSAN_1") = CDec(rowFind("YOSAN_1")) + gItemData.decYosan

                Case 2
                    rowFind("YOSAN_2") = CDec(rowFind("YOSAN_2")) + gItemData.decYosan

                Case 3
                    rowFind("YOSAN_3") = CDec(rowFind("YOSAN_3")) + gItemData.decYosan

                Case 4
                    rowFind("YOSAN_4") = CDec(rowFind("YOSAN_4")) + gItemData.decYosan

                Case 5
                    rowFind("YOSAN_5") = CDec(rowFind("YOSAN_5")) + gItemData.decYosan

                Case 6
                    rowFind("YOSAN_6") = CDec(rowFind("YOSAN_6")) + gItemData.decYosan

                Case 7
                    rowFind("YOSAN_7") = CDec(rowFind("YOSAN_7")) + gItemData.decYosan

                Case 8
                    rowFind("YOSAN_8") = CDec(rowFind("YOSAN_8")) + gItemData.decYosan

                Case 9
                    rowFind("YOSAN_9") = CDec(rowFind("YOSAN_9")) + gItemData.decYosan

                Case 10
                    rowFind("YOSAN_10") = CDec(rowFind("YOSAN_10")) + gItemData.decYosan

                Case 11
                    rowFind("YOSAN_11") = CDec(rowFind("YOSAN_11")) + gItemData.decYosan

                Case 12
                    rowFind("YOSAN_12") = CDec(rowFind("YOSAN_12")) + gItemData.decYosan

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as subMain_Insert, but for gdtbTenpo keyed by store only.
    ''' </summary>
    Private Sub subTenpo_Insert(ByVal intType As Integer)

        Dim drowNew As DataRow = gdtbTenpo.NewRow()

        drowNew("TENPO") = gItemData.intTENPO
        subTenpo_Update(intType, drowNew)

        gdtbTenpo.Rows.Add(drowNew)

    End Sub

    ''' <summary>
    ''' Adds gItemData.decUrkei to the TOTAL column of period intType. An index outside 0 to 12
    ''' changes nothing.
    ''' </summary>
    Private Sub subTenpo_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        Select Case intType
            Case 0
                rowFind("TOTAL") = CDec(rowFind("TOTAL")) + gItemData.decUrkei

            Case 1
                rowFind("TOTAL_1") = CDec(rowFind("TOTAL_1")) + gItemData.decUrkei

            Case 2
                rowFind("TOTAL_2") = CDec(rowFind("TOTAL_2")) + gItemData.decUrkei

            Case 3
                rowFind("TOTAL_3") = CDec(rowFind("TOTAL_3")) + gItemData.decUrkei

            Case 4
                rowFind("TOTAL_4") = CDec(rowFind("TOTAL_4")) + gItemData.decUrkei

            Case 5
                rowFind("TOTAL_5") = CDec(rowFind("TOTAL_5")) + gItemData.decUrkei

            Case 6
                rowFind("TOTAL_6") = CDec(rowFind("TOTAL_6")) + gItemData.decUrkei

            Case 7
                rowFind("TOTAL_7") = CDec(rowFind("TOTAL_7")) + gItemData.decUrkei

            Case 8
                rowFind("TOTAL_8") = CDec(rowFind("TOTAL_8")) + gItemData.decUrkei

            Case 9
                rowFind("TOTAL_9") = CDec(rowFind("TOTAL_9")) + gItemData.decUrkei

            Case 10
                rowFind("TOTAL_10") = CDec(rowFind("TOTAL_10")) + gItemData.decUrkei

            Case 11
                rowFind("TOTAL_11") = CDec(rowFind("TOTAL_11")) + gItemData.decUrkei

            Case 12
                rowFind("TOTAL_12") = CDec(rowFind("TOTAL_12")) + gItemData.decUrkei

        End Select

    End Sub

    ''' <summary>
    ''' Handles each function key the dialog raises. It resets the progress bar and message, records
    ''' the rbn1 choice, and dispatches to the settings dialog, exit, or one of four outputs. Each
    ''' output validates first, extracts, and continues only when rows were found.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        '他フォーム表示用変数宣言
        Dim objFrm帳票プリント As New mFrmRptPrint      'Ｆプリント
        Dim intRtn As Integer                           '実行メソッドリターン値

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' Ends up as 1 or 2 for the first or second rbn1 option, and 0 when neither is
            ' checked.
            gintRbnFlag1 = 0

            If gFrmプリント範囲.rbn1_1.Checked = True Then
                gintRbnFlag1 = 1

            ElseIf gFrmプリント範囲.rbn1_2.Checked = True Then
                gintRbnFlag1 = 2
            End If

            Select Case e
                Case C_F設定
                    '２０１１．０８．１１
                    Dim objFrmSet As New FrmMT2203_設定
                    ' The settings dialog is modal; the key bar is redrawn after it closes.
                    objFrmSet.ShowDialog()
                    objFrmSet.Dispose()
                    objFrmSet = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case C_F終了
                    ' The operator chosen in the dialog is copied back before closing, so
                    ' FormClosed saves it.
                    glngIni担当者 = .glngIni担当者    'プリント担当者をコピー     '２０１１．０６．２７
                    .Close()
                    Me.Close()

                Case C_F印刷
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then

                            ' gintPrintType is set before mFrmRptPrint is shown: 1 for key 5, 2
                            ' for the immediate print and 3 for PDF.
                            gintPrintType = 1
                            objFrm帳票プリント.ShowDialog()     'Fプリントを起動する
                            objFrm帳票プリント.Dispose()
                            objFrm帳票プリント = Nothing

                        End If
                    End If
                Case C_F即印刷
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                    '印刷中です。メッセージ編集
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' Refresh forces the message to paint before the modal report form
                            ' takes over; the second refresh after it closes shows message 25.
                            gFrmプリント範囲.CntFP.Refresh()

                            gintPrintType = 2
                            objFrm帳票プリント.ShowDialog()            'Fプリントを起動する
                            objFrm帳票プリント.Dispose()
                            objFrm帳票プリント = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                    '印刷が終了しました。メッセージ編集
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()

                        End If
                    End If
                Case C_FＰＤＦ
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()   'データの抽出

                        If mdecRec_Cnt > 0 Then     'データがある時
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                        'ファイル出力中です。メッセージ編集
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF target is chosen first, and the report form runs only when
                            ' subPDFFile_Out returns status 0.
                            intRtn = subPDFFile_Out()
                            If intRtn = 0 Then

                                gintPrintType = 3
                                objFrm帳票プリント.ShowDialog()            'Fプリントを起動する
                                objFrm帳票プリント.Dispose()
                                objFrm帳票プリント = Nothing
                            End If

                        Else                        'データがない時       '２０１５．０７．２８
                            With gobjCommDB
                                ' With no data the bar message is cleared; subプリント実行処理 has already
                                ' shown the no-data box.
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""                                                                                                                        'メッセージクリア
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If


                Case C_FＣＳＶ
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()   'データの抽出
                        If mdecRec_Cnt > 0 Then     'データがある時
                            subＣＳＶ書出処理()
                        Else                        'データがない時       '２０１５．０７．２８
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select

        End With

        e = 0

    End Sub

    ''' <summary>
    ''' Validates the dialog and sets gint推移Type and gintRituType, which the date ranges, extraction
    ''' and output all read. If no option in a group is checked, the previous type stays. Both
    ''' failures show message 17.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean                                     '実行条件仕訳                    '２０１７．０６．０７

        ' Starts as True. Each failing check sets it to False and exits before the period and
        ' ratio types are touched.
        fnc実行条件チェック = True

        With gFrmプリント範囲

            '印刷データ検索
            If .mblnERR_On Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                      'メッセージ編集
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            '帳票明細行
            If .chk1_1.Checked = False And .chk1_2.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                      'メッセージ編集
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            '推移タイプの設定
            If .rbn2_1.Checked = True Then
                gint推移Type = 1
            ElseIf .rbn2_2.Checked = True Then
                gint推移Type = 2
            ElseIf .rbn2_3.Checked = True Then
                gint推移Type = 3
            ElseIf .rbn2_4.Checked = True Then
                gint推移Type = 4
            End If

            '計算タイプの設定
            If .rbn3_1.Checked = True Then
                gintRituType = 1
            ElseIf .rbn3_2.Checked = True Then
                gintRituType = 2
            ElseIf .rbn3_3.Checked = True Then
                gintRituType = 3
            ElseIf .rbn3_4.Checked = True Then
                gintRituType = 4
            End If

        End With

    End Function

    ''' <summary>
    ''' Fills the extraction parameters of gFrm集計明細 from the dialog. A From of 0 with a To at or
    ''' above the field's maximum means no filter for that field. Parameter indexes used: 1 date, 3
    ''' store, 4 to 8, 9 class, 10, 11, 12, 15, 19 and 20.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            .subPara_new()                          '共通項目の設定

            ' Every extraction reads data table 1 with the basic Bara type and a shown but
            ' minimized progress window.
            .gintDataTableNo = 1                    '集計データテーブルナンバーを１に設定
            .gintBaraType = C_基本                       'Baraタイプを基本に設定
            .gblnFrmDisp = True                     'ミニダイアログの表示（False:非表示 True:表示）
            .gintTanaDate = 0
            .WindowState = FormWindowState.Minimized

            ' Passes an Oracle index hint as text on hint parameter 4.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            '店舗Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                ' For logon store 99999 the dialog's store range is used, and From 0 with To 99999
                ' or more drops the store filter. For example, From 0 To 99999 means all stores,
                ' while From 5 To 20 filters to stores 5 to 20. Any other logon store restricts
                ' the extraction to that store regardless of the dialog.
                If gintIni処理店舗 = 99999 Then                             'ログオンの店舗が共通店の時
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False         '未設定（全店舗）
                    Else
                        .gPara基本(3).blnWhereFlag = True          '設定あり
                        .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True          '設定あり
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '年月指定
            .gPara基本(1).blnWhereFlag = True

            '大分類Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_大分).mintFlag = 1 Then
                ' The same rule applies to each field with its own maximum: 9999 for 大分類, 分類, 部門,
                ' クラス, レポート and レジ, 999999 for 仕入先, 999999999 for メーカー, and 9999999999999 for 商品,
                ' 担当者 and 得意先. CLng raises an exception on non-numeric text, so these fields must
                ' hold numbers when their flag is 1.
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                    '設定なし（全大分類）
                Else
                    .gPara基本(4).blnWhereFlag = True          '設定あり
                    .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                    .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                End If
            End If

            '分類Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_分類).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                    '設定なし（全分類）
                Else
                    .gPara基本(5).blnWhereFlag = True          '設定あり
                    .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                    .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                End If
            End If

            '部門Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_部門).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    '設定なし（全部門）
                Else
                    .gPara基本(6).blnWhereFlag = True       '設定あり
                    .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                    .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                End If
            End If

            '仕入先Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_仕入先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    '設定なし（全仕入先）
                Else
                    .gPara基本(7).blnWhereFlag = True        '設定あり
                    .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                    .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                End If
            End If

            'メーカーＦｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_メーカー).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    '設定なし（全メーカー）
                Else
                    .gPara基本(8).blnWhereFlag = True          '設定あり
                    .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                    .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                End If
            End If

            'クラスＦｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                    '設定なし（全クラス）
                Else
                    .gPara基本(9).blnWhereFlag = True           '設定あり
                    .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                End If
            End If

            '商品Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_商品).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                    '設定なし（全商品）
                Else
                    .gPara基本(10).blnWhereFlag = True           '設定あり
                    .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                    .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                End If
            End If

            '担当者Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                    '設定なし（全担当者）
                Else
                    .gPara基本(11).blnWhereFlag = True           '設定あり
                    .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                    .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                End If
            End If

            '得意先Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                    '設定なし（全得意先）
                Else
                    .gPara基本(12).blnWhereFlag = True        '設定あり
                    .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                    .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                End If
            End If

            '委託Ｆｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_委託).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                    '設定なし（全委託）
                Else
                    .gPara基本(19).blnWhereFlag = True        '設定あり
                    .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                    .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                End If
            End If

            'レポートＦｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_レポート).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                    '設定なし（全レポート番号）
                Else
                    .gPara基本(15).blnWhereFlag = True        '設定あり
                    .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                End If
            End If

            'レジＦｒｏｍ〜Ｔｏ（プリント範囲）
            If gudt項目Data(C_レジ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                    '設定なし（全レジ番号）
                Else
                    .gPara基本(20).blnWhereFlag = True        '設定あり
                    .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Chooses the PDF target by reusing the CSV write settings of gobjCommDB with a PDF name and
    ''' filter, starting in gstrIniPDF_PATH. Unlike the CSV name, only full-width spaces are removed
    ''' from the title. The status selects message 29, 21, 23 or 20 and is returned, so the caller
    ''' continues only on 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer                                                            '２０１３．１０．１５

        gobjCommDB.mstrCSV_Write_Title = Replace(gHeaderTitle, "　", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(gHeaderTitle, "　", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status                       'ステータス

        If intStatus = 0 Then
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                         'メッセージ編集
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                         '処理を中止しました。メッセージ編集
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1                                                                                         'ファイル書き込みエラーです。メッセージ編集
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If

        subPDFFile_Out = intStatus

    End Function

    ''' <summary>
    ''' Extraction driver. It resets the tables, hands gdtbMain to gobjClass, computes the 13 date
    ''' ranges, and runs gFrm集計明細 once per period, plus once more per period for the prior year when
    ''' the ratio type is 2. It then applies the store totals for type 3, sorts by store and class,
    ''' and records the row count.
    ''' </summary>
    Private Sub subプリント実行処理()

        Dim strSORT As String = "TENPO , CLASS "


        With gFrmプリント範囲
            'プログレスバー設定
            If gintRituType = 2 Then
                .CntFP.mcntFPintPbar(0) = 29
            Else
                .CntFP.mcntFPintPbar(0) = 16
            End If
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked

            gblnAllTenpo = gFrmプリント範囲.chk1_2.Checked

            ' Both tables are cleared so that a second run in the same session starts from zero
            ' instead of adding onto the last result.
            gdtbMain.Clear()
            gdtbTenpo.Clear()

            ' The title line's definition flag chooses the class range passed to
            ' FncClass_DataTable_Get: flag 1 passes classes 0 to 9999, and flag 2 passes the
            ' dialog's class range. When the logon store is not 99999, the dialog's store From
            ' value is passed as both ends of the store range.
            If gudt項目Data(C_基本).mintFlag = 1 Then
                gobjClass.mintKaisya = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjClass.FncClass_DataTable_Get(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗To.Text), 0, 9999)
                Else
                    gobjClass.FncClass_DataTable_Get(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗From.Text), 0, 9999)
                End If
            End If

            If gudt項目Data(C_基本).mintFlag = 2 Then
                gobjClass.mintKaisya = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjClass.FncClass_DataTable_Get(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗To.Text), CInt(.txtクラスFrom.Text), CInt(.txtクラスTo.Text))
                Else
                    gobjClass.FncClass_DataTable_Get(gdtbMain, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗From.Text), CInt(.txtクラスFrom.Text), CInt(.txtクラスTo.Text))
                End If

            End If

            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            ' The date ranges must be set before the loops, which read gudtDataHani for each
            ' period.
            Call sub日付範囲_Set()                'AddＮｅｗ

            '　集計明細　データ抽出
            sub集計明細_共通項目作成()
            ' Groups the extraction by store (group 0) and class (group 1); subRowData_Syori then
            ' reads GTENPO and GCLASS from each result row.
            gFrm集計明細.gPara基本(3).intGroup = 0
            gFrm集計明細.gPara基本(9).intGroup = 1
            gFrm集計明細.gPara取得(51).blnGetFlag = True
            gFrm集計明細.gPara明細(1).blnGetFlag = True
            gFrm集計明細.gPara明細(2).blnGetFlag = True
            gFrm集計明細.gPara明細(4).blnGetFlag = True

            '当月〜１２月前
            For intI As Integer = 0 To 12
                .CntFP.mcntFPintPbar(1) = intI + 2
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計明細
                    .gPara基本(1).blnWhereFlag = True
                    ' Each pass restricts the date parameter to period intI and runs the
                    ' extraction modally. Its result table is read right after ShowDialog returns,
                    ' so the passes run strictly one after another.
                    .gPara基本(1).lngFrom = gudtDataHani(intI).intDate_S
                    .gPara基本(1).lngTo = gudtDataHani(intI).intDate_E
                    .ShowDialog()

                    Call subdtbData_To_dtbMain_Syori(1, intI)  '売上データ　書き込み()
                End With
            Next

            ' For ratio type 2 the common parameters are rebuilt, and the same 13 periods are
            ' extracted again for the year before, using intDate_ZS to intDate_ZE. Mode 2 puts
            ' those sales into YOSAN, the base of the year-on-year ratio. This pass requests only
            ' 明細(4) among the detail flags.
            If gintRituType = 2 Then

                Call sub集計明細_共通項目作成()                 'AddＮｅｗ

                '　集計明細　データ抽出
                gFrm集計明細.gPara基本(3).intGroup = 0
                gFrm集計明細.gPara基本(9).intGroup = 1
                gFrm集計明細.gPara取得(51).blnGetFlag = True
                gFrm集計明細.gPara明細(4).blnGetFlag = True

                '当月〜１２月前
                For intI As Integer = 0 To 12
                    ' intI + 15 continues the progress bar from 15 to 27.
                    .CntFP.mcntFPintPbar(1) = intI + 15
                    .CntFP.cntsubFP_Disp(6)

                    With gFrm集計明細
                        .gPara基本(1).blnWhereFlag = True
                        .gPara基本(1).lngFrom = gudtDataHani(intI).intDate_ZS
                        .gPara基本(1).lngTo = gudtDataHani(intI).intDate_ZE
                        .ShowDialog()

                        Call subdtbData_To_dtbMain_Syori(2, intI)      '売上データ　書き込み()
                    End With
                Next
            End If


            If gintRituType = 2 Then
                .CntFP.mcntFPintPbar(1) = 28
            Else
                .CntFP.mcntFPintPbar(1) = 15
            End If

            .CntFP.cntsubFP_Disp(6)

            ' For type 3 this must run after all passes, once gdtbTenpo holds complete store
            ' totals.
            If gintRituType = 3 Then
                Call subTenpo_Total_To_Main_Yosan()     'データテーブル２(店舗別計上額)をデータテーブル１(クラス売上)に追加()
            End If

            ' Sorts by copying: the view is sorted by TENPO then CLASS, rows are imported in that
            ' order into a clone of the schema, and gdtbMain is replaced. The outputs therefore
            ' see rows ordered by store, with the 99999 total rows last. The clone carries the
            ' primary key, so later Find calls still work.
            Dim dvMain As DataView = gdtbMain.DefaultView
            Dim dtSort As DataTable = gdtbMain.Clone()
            dvMain.Sort = strSORT

            For Each dataView_row As DataRowView In dvMain
                dtSort.ImportRow(dataView_row.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = dtSort

            If gintRituType = 2 Then
                .CntFP.mcntFPintPbar(1) = 29
            Else
                .CntFP.mcntFPintPbar(1) = 16
            End If

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            ' Gate for every output. When it is zero, message 15 is shown,
            ' focus returns to the first input and progress resets.
            mdecRec_Cnt = gdtbMain.Rows.Count
            If mdecRec_Cnt = 0 Then
                '※※メッセージ、月別推移表・・・"データが存在しません。
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then MsgBox(.mstrMsg_1)                                                                                        'データが存在しませんメッセージ編集
                End With
                ' After a no-data result, focus goes to the store From field if it is enabled,
                ' otherwise to the date From field, and the progress bar returns to 0.
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

            End If
        End With

    End Sub

    ''' <summary>
    ''' Fills gudtDataHani(0) to (12) with yyyyMMdd integers. Index 0 is the period containing the
    ''' base date; each later index is one day, seven days or one closing month earlier. For ratio type 2
    ''' the same periods one year earlier also go into intDate_ZS and intDate_ZE.
    ''' </summary>
    Private Sub sub日付範囲_Set()
        '=============================================================================
        '       機能    ：　指定された日付をもとに、
        '           　　　　　前１２月、前１２週、前１２日、本年度、期間指定期間日付、　
        '           　　　　　および前１２月、前１２週、前１２日、本年度、期間指定期間の前年日付を求める 
        '           　　　　掃き出す
        '       備考    ：
        '=============================================================================

        Dim dteI As Date = CDate(gFrmプリント範囲.txt日付From.Text)
        Dim intWork As Integer
        Dim intNENDO As Integer

        ' The week start, period start and closing day must be set before each range lookup, so
        ' that weeks and closing months follow the configured settings.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' For type 4, the base date is first replaced by the date gobj日付管理 returns in mintEnd年日付
        ' for the entered date. The 13 closing months are then counted back from there.
        If gint推移Type = 4 Then        '２０１６．１０．３０
            intWork = CInt(Format(dteI, "yyyyMMdd"))
            gobj日付管理.mintStartDate = intWork
            gobj日付管理.mintEndDate = intWork
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()
            dteI = CDate(Format(gobj日付管理.mintEnd年日付, "0000/00/00"))
        End If

        '=============前１２日，前１２週，前１２月前１２ヶ月の期間指定・・・= 年度の期間範囲の１２月前
        For intI As Integer = 0 To 12
            Select Case gint推移Type      '２０１６．１０．２７
                Case 1
                    ' Type 1 steps back one day per index. Type 2 steps back seven days per index,
                    ' so index 3 is the base date minus 21 days.
                    intWork = CInt(Format(dteI.AddDays(intI * -1), "yyyyMMdd"))
                Case 2
                    intWork = CInt(Format(dteI.AddDays(intI * -7), "yyyyMMdd"))
                Case 3, 4
                    ' Each earlier month is the one that closes on the day before the later one
                    ' starts, so no closing month is skipped or taken twice.
                    intWork = If(intI = 0, CInt(Format(dteI, "yyyyMMdd")), CInt(Format(CDate(Format(gudtDataHani(intI - 1).intDate_S, "0000/00/00")).AddDays(-1), "yyyyMMdd")))
            End Select

            ' The prior-year date is the same day one year earlier via AddYears; a 29 February
            ' becomes 28 February.
            intNENDO = CInt(Format(CDate(Format(intWork, "0000/00/00")).AddYears(-1), "yyyyMMdd"))		'前年

            gobj日付管理.mintStartDate = intWork	'日付Set
            gobj日付管理.mintEndDate = intWork		'日付Set
            gobj日付管理.Fnc日付範囲取得()               '開始終了日付の算出
            gobj日付管理.Fnc年月範囲取得()

            ' For weekly and monthly periods, index 0 ends on the base date itself, so the current
            ' period counts only up to that day, while earlier indexes cover the whole week or
            ' closing month. Type 4 always uses full closing months from gobj日付管理.
            Select Case gint推移Type      '２０１６．１０．２７
                Case 1
                    gudtDataHani(intI).intDate_S = intWork
                    gudtDataHani(intI).intDate_E = intWork

                Case 2
                    gudtDataHani(intI).intDate_S = gobj日付管理.mintStart週日付     '週の開始終了日付
                    '２０１６．１０．２７　↓↓↓
                    If intI = 0 Then
                        gudtDataHani(intI).intDate_E = intWork
                    Else
                        gudtDataHani(intI).intDate_E = gobj日付管理.mintEnd週日付
                    End If
                Case 3
                    gudtDataHani(intI).intDate_S = gobj日付管理.mintStart月日付     '月の開始終了日付
                    '２０１６．１０．２７　↓↓↓
                    If intI = 0 Then
                        gudtDataHani(intI).intDate_E = intWork
                    Else
                        gudtDataHani(intI).intDate_E = gobj日付管理.mintEnd月日付
                    End If
                Case 4        '２０１６．１０．３０
                    gudtDataHani(intI).intDate_S = gobj日付管理.mintStart月日付     '月の開始終了日付
                    gudtDataHani(intI).intDate_E = gobj日付管理.mintEnd月日付
            End Select

            ' For ratio type 2 the same lookup is repeated for the prior-year date, and the result
            ' goes into ZS and ZE, which the second extraction pass reads.
            If gintRituType = 2 Then
                gobj日付管理.mintStartDate = intNENDO	'日付Set
                gobj日付管理.mintEndDate = intNENDO		'日付Set
                gobj日付管理.Fnc日付範囲取得()               '開始終了日付の算出
                gobj日付管理.Fnc年月範囲取得()

                Select Case gint推移Type      '２０１６．１０．２７
                    Case 1
                        gudtDataHani(intI).intDate_ZS = intNENDO
                        gudtDataHani(intI).intDate_ZE = intNENDO

                    Case 2
                        gudtDataHani(intI).intDate_ZS = gobj日付管理.mintStart週日付     '週の開始終了日付
                        '２０１６．１０．２７　↓↓↓
                        If intI = 0 Then
                            gudtDataHani(intI).intDate_ZE = intNENDO
                        Else
                            gudtDataHani(intI).intDate_ZE = gobj日付管理.mintEnd週日付
                        End If
                    Case 3
                        gudtDataHani(intI).intDate_ZS = gobj日付管理.mintStart月日付     '月の開始終了日付
                        '２０１６．１０．２７　↓↓↓
                        If intI = 0 Then
                            gudtDataHani(intI).intDate_ZE = intNENDO
                        Else
                            gudtDataHani(intI).intDate_ZE = gobj日付管理.mintEnd月日付
                        End If
                    Case 4        '２０１６．１０．３０
                        gudtDataHani(intI).intDate_ZS = gobj日付管理.mintStart月日付     '月の開始終了日付
                        gudtDataHani(intI).intDate_ZE = gobj日付管理.mintEnd月日付
                End Select
            End If
        Next intI
    End Sub

    ''' <summary>
    ''' For ratio type 3, every main row's YOSAN columns take its store's period totals from
    ''' gdtbTenpo, so URKEI / YOSAN becomes the class's share of its store. For example, class sales
    ''' of 250 in a store totalling 1000 give 25.00. The 99999 rows get the all-store totals. A
    ''' store missing from gdtbTenpo gets zeros, which the output turns into ratio 0.
    ''' </summary>
    Private Sub subTenpo_Total_To_Main_Yosan()
        Dim intI As Integer
        Dim intMAX As Integer
        Dim pkey(0) As Object

        ' Loops over the existing rows by index; only values change here, never the row count.
        intMAX = gdtbMain.Rows.Count - 1

        For intI = 0 To intMAX
            Dim drowData As DataRow = gdtbMain.Rows(intI)
            Dim drowFind As DataRow

            pkey(0) = CInt(drowData("TENPO"))
            drowFind = gdtbTenpo.Rows.Find(pkey)

            If drowFind Is Nothing Then
                drowData("YOSAN") = 0
                drowData("YOSAN_1") = 0
                drowData("YOSAN_2") = 0
                drowData("YOSAN_3") = 0
                drowData("YOSAN_4") = 0
                drowData("YOSAN_5") = 0
                drowData("YOSAN_6") = 0
                drowData("YOSAN_7") = 0
                drowData("YOSAN_8") = 0
                drowData("YOSAN_9") = 0
                drowData("YOSAN_10") = 0
                drowData("YOSAN_11") = 0
                drowData("YOSAN_12") = 0
            Else
                drowData("YOSAN") = CDec(drowFind("TOTAL"))
                drowData("YOSAN_1") = CDec(drowFind("TOTAL_1"))
                drowData("YOSAN_2") = CDec(drowFind("TOTAL_2"))
                drowData("YOSAN_3") = CDec(drowFind("TOTAL_3"))
                drowData("YOSAN_4") = CDec(drowFind("TOTAL_4"))
                drowData("YOSAN_5") = CDec(drowFind("TOTAL_5"))
                drowData("YOSAN_6") = CDec(drowFind("TOTAL_6"))
                drowData("YOSAN_7") = CDec(drowFind("TOTAL_7"))
                drowData("YOSAN_8") = CDec(drowFind("TOTAL_8"))
                drowData("YOSAN_9") = CDec(drowFind("TOTAL_9"))
                drowData("YOSAN_10") = CDec(drowFind("TOTAL_10"))
                drowData("YOSAN_11") = CDec(drowFind("TOTAL_11"))
                drowData("YOSAN_12") = CDec(drowFind("TOTAL_12"))
            End If

        Next
    End Sub

End Class
