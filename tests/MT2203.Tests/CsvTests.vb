Imports System.Reflection

''' <summary>F8 ＣＳＶ: the save dialog and the file that the first commit's subＣＳＶ書出処理 writes.</summary>
Public Class CsvTests

    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Private mstrMsg, mstrFile, mstrBox As String
    Private mintStatus As Integer

    Private Shared Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>Types strName into the save dialog and saves.</summary>
    Private Shared Function Save(ByVal strName As String) As Action(Of Form)
        Return Sub(f)
                   Dim all = f.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(c.Controls.Cast(Of Control)()))
                   all.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = strName
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Starts the program (with strLast as the CSV folder used last, unless Nothing: the settings
    ''' stay); in the print-range dialog fills gdtbMain with a store row and a total row for period
    ''' type intType and ratio type intRitu, and runs subＣＳＶ書出処理; save answers the save dialog,
    ''' a message box's text goes to mstrBox.
    ''' </summary>
    Private Sub RunCsv(ByVal strLast As String, ByVal intType As Integer, ByVal intRitu As Integer, ByVal save As Action(Of Form))
        If strLast IsNot Nothing Then WriteSettings(Sub(x) x.XmlCSV_WRITE_PATHLast = strLast)
        Sql("INSERT INTO tenpo VALUES (71, '試験店') ON CONFLICT (tenpo) DO UPDATE SET tenpo_nm = EXCLUDED.tenpo_nm")
        Sql("INSERT INTO classmf VALUES (1, 710, '試験クラス') ON CONFLICT (kaisya, class) DO UPDATE SET class_nm = EXCLUDED.class_nm")
        mstrBox = Nothing
        RunProgram(Sub(f)
                       If TypeOf f Is Frmプリント範囲 Then
                           gint推移Type = intType
                           gintRituType = intRitu
                           For intI = 0 To 12
                               gudtDataHani(intI).intDate_S = 20240101 + intI
                               gudtDataHani(intI).intDate_E = 20240201 + intI
                           Next
                           For Each intTenpo In {71, 99999}
                               Dim row = gdtbMain.NewRow()
                               row("TENPO") = intTenpo : row("CLASS") = 710
                               row("KOSU") = 3 : row("URKEI") = 1200 : row("YOSAN") = 300
                               row("KOSU_12") = 1 : row("URKEI_12") = 500
                               gdtbMain.Rows.Add(row)
                           Next
                           GetType(mFrmMT2203).GetMethod("subＣＳＶ書出処理", BindingFlags.NonPublic Or BindingFlags.Instance).
                               Invoke(Application.OpenForms.OfType(Of mFrmMT2203)().First(), Nothing)
                           mstrMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg
                           mintStatus = gobjCommDB.mintCSV_Write_Status
                           mstrFile = gobjCommDB.mstrCSV_Write_File_Name
                           f.Close()
                       ElseIf MsgText(f) IsNot Nothing Then
                           mstrBox = MsgText(f)
                           CType(f.AcceptButton, Button).PerformClick()
                       Else
                           save(f)
                       End If
                   End Sub)
    End Sub

    <Fact>
    Public Sub Csv_WritesTitleHeadingsAndRows_AndTheNextStartOpensInTheFolderUsedLast()
        OnUi(Sub()
                 Dim strDirA = NewDir(), strDirB = NewDir()
                 Dim strZero = String.Concat(Enumerable.Repeat("0,0,0,", 11))

                 ' Weeks (13 periods), gross margin YOSAN/URKEI; the dialog opens in A, the file goes to B.
                 RunCsv(strDirA, 2, 1, Save(Path.Combine(strDirB, "a.csv")))
                 Assert.Equal("ファイル出力しました。", mstrMsg)
                 Dim strLine = File.ReadAllText(Path.Combine(strDirB, "a.csv"), SJIS).Split({vbCrLf}, StringSplitOptions.None)
                 Assert.Equal(5, strLine.Length)
                 Assert.Equal("クラス別売上推移表(MT2203)[前１２週]", strLine(0))
                 Assert.StartsWith("店舗,店舗名称,クラス,クラス名称,2024/01/13-2024/02/13_数量,2024/01/13-2024/02/13_金額,2024/01/13-2024/02/13_粗利率  ,", strLine(1))
                 Assert.Equal(4 + 3 * 13 + 1, strLine(1).Split(","c).Length)
                 Assert.Equal("71,試験店,710,試験クラス,1,500,0," & strZero & "3,1200,25.00,", strLine(2))
                 Assert.Equal(",店舗合計,710,試験クラス,1,500,0," & strZero & "3,1200,25.00,", strLine(3))
                 Assert.Equal("", strLine(4))
                 ' FormClosed kept the folder used.
                 Assert.Equal(strDirB, ReadSettings().XmlCSV_WRITE_PATHLast)

                 ' Next start: fiscal year (12 periods), year-on-year URKEI/YOSAN; the bare name is B's
                 ' file, which is written anew once overwriting is confirmed.
                 RunCsv(Nothing, 4, 2, Save("a.csv"))
                 Assert.Contains(Path.Combine(strDirB, "a.csv"), mstrBox)
                 strLine = File.ReadAllText(Path.Combine(strDirB, "a.csv"), SJIS).Split({vbCrLf}, StringSplitOptions.None)
                 Assert.Equal(5, strLine.Length)
                 Assert.Equal("クラス別売上推移表(MT2203)[本年度]", strLine(0))
                 Assert.Equal(4 + 3 * 12 + 1, strLine(1).Split(","c).Length)
                 Assert.Equal("71,試験店,710,試験クラス," & strZero & "3,1200,400.00,", strLine(2))
                 Directory.Delete(strDirA) : Directory.Delete(strDirB, True)
             End Sub)
    End Sub

    <Fact>
    Public Sub Csv_Cancel_OtherExtension_AndUnwritableFile_ShowTheirMessages()
        OnUi(Sub()
                 ' A folder that does not exist still opens the dialog; cancelling writes nothing.
                 Dim strDir = NewDir()
                 RunCsv(Path.Combine(strDir, "none"), 2, 1, Sub(f) f.CancelButton.PerformClick())
                 Assert.Equal(2, mintStatus)
                 Assert.Equal("処理を中止しました。", mstrMsg)
                 Assert.Empty(Directory.GetFileSystemEntries(strDir))

                 RunCsv(strDir, 2, 1, Save("x.txt"))
                 Assert.Equal(1, mintStatus)
                 Assert.Equal(Path.Combine(strDir, "x.txt"), mstrFile)
                 Assert.Equal("ファイルの種類が違います。", mstrMsg)
                 Assert.Empty(Directory.GetFileSystemEntries(strDir))

                 ' A folder takes the chosen name once the dialog has closed, so the file cannot be written.
                 Dim strFile = Path.Combine(strDir, "u.csv")
                 RunCsv(strDir, 2, 1, Sub(f)
                                          Save("u.csv")(f)
                                          Directory.CreateDirectory(strFile)
                                      End Sub)
                 Assert.Equal(0, mintStatus)
                 Assert.Equal("ファイル書き込みエラーです。", mstrBox)
                 Directory.Delete(strDir, True)
             End Sub)
    End Sub

End Class
