Imports System.Reflection

''' <summary>The print-range dialog as the program runs it: layout, keys, input check, operator key.</summary>
Public Class DialogTests

    ''' <summary>
    ''' The key row's text for message 17, which both a refused F8 and a failed input check leave in
    ''' CntFP.mcntFPstrMsg.
    ''' </summary>
    Private Const C_Msg17 As String = "入力エラーがあります。"

    ''' <summary>A key press on the dialog, as the keyboard delivers it.</summary>
    Private Shared Sub Press(ByVal d As Form, ByVal key As Keys)
        ' Calling the protected Control.OnKeyDown by reflection on the form itself runs the form's
        ' KeyDown handling without a real keyboard or focus, so Fkey and the form's own checks
        ' decide what the key does.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Runs the program with the built-in definitions: act works in the dialog, then F1 ends it; other
    ''' answers every other window. A failure inside act is rethrown at the end.
    ''' </summary>
    Private Shared Sub RunDialog(ByVal act As Action(Of Frmプリント範囲), Optional ByVal other As Action(Of Form) = Nothing)
        ' File.Delete raises no error when the file is absent, so a first run needs no check.
        File.Delete(DefinitionFile)
        ' Keeping the exception instead of letting it escape lets F1 and Close below still run, so
        ' the program ends and RunProgram returns before the test fails.
        Dim err As Exception = Nothing
        RunProgram(Sub(f)
                       Dim d = TryCast(f, Frmプリント範囲)
                       ' Each window other than the print-range dialog, such as a message or an
                       ' input box, goes to other, or is closed when none is given.
                       If d Is Nothing Then
                           If other Is Nothing Then f.Close() Else other(f)
                           Return
                       End If
                       Try
                           act(d)
                       Catch ex As Exception
                           err = ex
                       End Try
                       ' F1 is pressed whether or not act failed; the Close below covers a dialog
                       ' that F1 left open.
                       Press(d, Keys.F1)
                       If d.Visible Then d.Close()
                   End Sub)
        ' The new exception's message carries the full text and stack of the failure, and the
        ' original stays as InnerException.
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
    End Sub

    <Fact>
    Public Sub Keys_ReachOutWithTheirNumber_FromKeyboardAndKeyRow_OnlyWhenEnabled()
        OnUi(Sub()
                 WriteSettings()
                 RunDialog(Sub(d)
                               ' Both プリント店舗 unchecked: Out(8) puts message 17 on the key row.
                               d.chk1_1.Checked = False
                               d.chk1_2.Checked = False
                               ' With F8 disabled the press leaves the marker "x" untouched; once
                               ' enabled, the same press runs the check and replaces it with
                               ' message 17.
                               d.Fkey(8) = False
                               d.CntFP.mcntFPstrMsg = "x"
                               Press(d, Keys.F8)
                               Assert.Equal("x", d.CntFP.mcntFPstrMsg)
                               d.Fkey(8) = True
                               Press(d, Keys.F8)
                               Assert.Equal(C_Msg17, d.CntFP.mcntFPstrMsg)

                               ' A click on the key row does the same; the Shift layer is shown in the lower row.
                               Dim btn8 = d.CntFP.Controls.OfType(Of Button)().First(Function(b) CInt(b.Tag) = 8)
                               ' The marker is reset so the assertion below proves the click, not
                               ' the earlier key press, wrote message 17.
                               d.CntFP.mcntFPstrMsg = "x"
                               btn8.PerformClick()
                               Assert.Equal(C_Msg17, d.CntFP.mcntFPstrMsg)
                               ' Button 13 is found by its Tag; its text holding 担当者 shows the
                               ' Shift layer's operator key in the lower row.
                               Assert.True(d.CntFP.Controls.OfType(Of Button)().First(Function(b) CInt(b.Tag) = 13).Text.Contains("担当者"))
                           End Sub)
             End Sub)
    End Sub

    <Fact>
    Public Sub Layout_FromBuiltInDefinitions_ShowsStoreDateClass_AndFixesAStoreOtherThan99999()
        OnUi(Sub()
                 WriteSettings()
                 RunDialog(Sub(d)
                               Assert.Equal("MT2203クラス別売上推移表", d.Text)
                               Assert.True(d.txt店舗From.Visible And d.txt店舗To.Visible And d.txt店舗From.Enabled)
                               Assert.Equal("0", d.txt店舗From.Text)
                               Assert.Equal("99999", d.txt店舗To.Text)
                               Assert.True(d.txt日付From.Visible)
                               Assert.False(d.txt日付To.Visible)
                               ' The date box shows gintSTART_Date through the 0000/00/00 mask,
                               ' e.g. 20240115 shows as 2024/01/15 where the date separator is a
                               ' slash.
                               Assert.Equal(Format(gintSTART_Date, "0000/00/00"), d.txt日付From.Text)
                               Assert.True(d.txtクラスFrom.Visible And d.txtクラスTo.Visible)
                               Assert.False(d.lbl年月.Visible Or d.txt年月From.Visible Or d.txt大分類From.Visible Or d.txt担当者From.Visible)
                               ' Groups: プリント店舗 both checked, 期間指定 option 3 (no argument), タイプ指定 option 1; 予算比 and the 明細 group hidden.
                               Assert.True(d.chk1_1.Checked And d.chk1_2.Checked And d.chk1_1.Visible)
                               Assert.Equal("プリント店舗", d.chk1_1.Parent.Text)
                               Assert.True(d.rbn2_3.Checked And Not d.rbn2_1.Checked)
                               Assert.Equal("前１２月", d.rbn2_3.Text)
                               Assert.True(d.rbn3_1.Checked And d.rbn3_3.Visible And Not d.rbn3_4.Visible)
                               Assert.False(d.rbn1_1.Visible)
                           End Sub)
                 WriteSettings(Sub(x) x.Xml処理店舗 = "5")
                 ' Finally restores the plain settings even when an assertion fails, so later
                 ' tests do not start with the fixed store 5.
                 Try
                     RunDialog(Sub(d)
                                   Assert.Equal("5", d.txt店舗From.Text)
                                   Assert.False(d.txt店舗From.Enabled Or d.txt店舗To.Visible)
                                   ' ShownGo was raised: it drops the store's To part.
                                   Assert.Equal(0, d.gudt項目Data(1).mintToTxtFlag)
                               End Sub)
                 Finally
                     WriteSettings()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub InputCheck_FromAboveTo_Letter_ImpossibleDate_SetErrOn_GoodInputClearsIt()
        OnUi(Sub()
                 WriteSettings()
                 RunDialog(Sub(d)
                               ' Unchecked プリント店舗 stop F8 after the check, whatever its outcome.
                               d.chk1_1.Checked = False
                               d.chk1_2.Checked = False
                               Dim date0 = d.txt日付From.Text
                               ' Class From 50 above To 10 is the error here; the focus landing on
                               ' txtクラスFrom shows the check points at the offending box.
                               d.txtクラスFrom.Text = "50"
                               d.txtクラスTo.Text = "10"
                               Press(d, Keys.F8)
                               Assert.True(d.mblnERR_On)
                               Assert.Same(d.txtクラスFrom, d.ActiveControl)
                               Assert.Equal(C_Msg17, d.CntFP.mcntFPstrMsg)

                               d.txtクラスFrom.Text = "1"
                               ' With the class range fixed, a letter in store To is the next
                               ' error; F5 also runs the input check.
                               d.txt店舗To.Text = "9a"
                               Press(d, Keys.F5)
                               Assert.True(d.mblnERR_On)
                               Assert.Same(d.txt店舗To, d.ActiveControl)

                               d.txt店舗To.Text = "99999"
                               ' 2023 is not a leap year, so 29 February is an impossible date.
                               d.txt日付From.Text = "2023/02/29"
                               Press(d, Keys.F8)
                               Assert.True(d.mblnERR_On)
                               Assert.Same(d.txt日付From, d.ActiveControl)

                               ' With every box valid again the check passes and mblnERR_On goes
                               ' back to False.
                               d.txt日付From.Text = date0
                               Press(d, Keys.F8)
                               Assert.False(d.mblnERR_On)
                           End Sub)
             End Sub)
    End Sub

    <Fact>
    Public Sub OperatorKey_KnownCodeChangesOperator_UnknownIsRefused_F1SavesIt()
        OnUi(Sub()
                 WriteSettings()
                 ' tanto is emptied so code 42 with level 3 is the only operator; 43 is therefore
                 ' unknown.
                 Sql("DELETE FROM tanto")
                 Sql("INSERT INTO tanto VALUES (@p0, 'テスト', @p1)", 42, 3)
                 ' The other handler reads code when it answers the input box, so changing it
                 ' between the two Shift+F1 presses makes the second entry unknown.
                 Dim code = "42"
                 Dim msg As String = Nothing
                 Dim header As String = Nothing
                 RunDialog(Sub(d)
                               Press(d, Keys.F1 Or Keys.Shift)
                               ' Header slot 8 holds the operator code after the known entry.
                               header = d.CntHP.mcntHP_NAME(8)
                               code = "43"
                               Press(d, Keys.F1 Or Keys.Shift)
                               ' The refused 43 leaves both the header and glngIni担当者 at 42.
                               Assert.Equal(header, d.CntHP.mcntHP_NAME(8))
                               Assert.Equal(42, d.glngIni担当者)
                           End Sub,
                           Sub(f)
                               ' A message window's text is kept in msg; any other window is taken
                               ' as the code input box, gets code typed into its first TextBox and
                               ' is accepted.
                               If MsgText(f) IsNot Nothing Then
                                   msg = MsgText(f)
                                   f.Close()
                               Else
                                   f.Controls.OfType(Of TextBox)().First().Text = code
                                   f.AcceptButton.PerformClick()
                               End If
                           End Sub)
                 Assert.Equal("42", header)
                 Assert.Contains("43", msg)
                 Assert.Equal(42, glngIni担当者)
                 ' Settings are read before WriteSettings resets them, so the asserts see what F1
                 ' saved: the code padded to five digits as 00042, and the operator's level 3.
                 Dim xml = ReadSettings()
                 WriteSettings()
                 Assert.Equal("00042", xml.Xml担当者)
                 Assert.Equal("3", xml.Xml担当Level)
             End Sub)
    End Sub

End Class
