''' <summary>The start: settings, database, server date, system master and the screen definition.</summary>
Public Class StartTests

    <Fact>
    Public Sub Load_ReadsSettingsAndMasters_AndWritesTheDefinitionThatTheNextStartReads()
        OnUi(Sub()
                 WriteSettings()
                 ' Deleting the definition file makes the first start use the built-in definition
                 ' and write it out, as checked below.
                 File.Delete(DefinitionFile)
                 Dim dialogs = 0
                 RunProgram(Sub(f)
                                If TypeOf f Is Frmプリント範囲 Then dialogs += 1
                                f.Close()
                            End Sub)
                 Assert.Equal(1, dialogs)
                 ' gintSTART_Date is today as yyyyMMdd.
                 Assert.Equal(CInt(Now.ToString("yyyyMMdd")), gintSTART_Date)
                 Assert.Equal(4, gint期首)
                 Assert.Equal(0, gint締日)
                 Assert.Equal(99999, gintIni処理店舗)
                 Assert.Equal("クラス別売上推移表", gHeaderTitle)
                 Dim text = File.ReadAllText(DefinitionFile, Encoding.GetEncoding("Shift_JIS"))
                 Assert.Contains("クラス別売上推移表", text)

                 ' The next start reads the definition file back instead of the built-in one.
                 File.WriteAllText(DefinitionFile, text.Replace("クラス別売上推移表", "テスト表"), Encoding.GetEncoding("Shift_JIS"))
                 RunProgram(Sub(f) f.Close())
                 Assert.Equal("テスト表", gHeaderTitle)
                 ' Removed so later starts use the built-in definition again.
                 File.Delete(DefinitionFile)
             End Sub)
    End Sub

    <Fact>
    Public Sub CommonStart_FailsWithoutSettings_AndDBOpenFailsWhenNothingAnswers()
        ' A fresh temp folder holds no settings, so pfc共通開始 fails; port 1 with a 3-second timeout
        ' makes pfcDBOpen return False rather than throw.
        Dim objCommDB As New clsCommDB With {.mstrPATH = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())}
        Assert.False(objCommDB.pfc共通開始(Nothing))
        objCommDB.Xml初期設定.Xmlオラクル = "Host=127.0.0.1;Port=1;Database=mt2203;Username=postgres;Timeout=3"
        Assert.False(objCommDB.pfcDBOpen())
    End Sub

End Class
