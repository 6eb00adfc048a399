Imports System.Reflection

''' <summary>Shift+F5: the key colours chosen in FrmMT2203_設定, the key row and the settings file.</summary>
Public Class SettingsFormTests

    Private Shared ReadOnly mcolPick As Color = Color.FromArgb(18, 52, 86)

    ''' <summary>
    ''' Starts the program; in the print-range dialog presses Shift+F5 through the first commit's key
    ''' handler, where 表示's back colour is picked and the form closed with blnOK. Returns the F5
    ''' key's back colour after the redraw.
    ''' </summary>
    Private Function RunSettings(ByVal blnOK As Boolean) As Color
        Dim colKey As Color
        RunProgram(Sub(f)
                       If TypeOf f Is Frmプリント範囲 Then
                           GetType(mFrmMT2203).GetMethod("gFrmプリント範囲_Out", BindingFlags.NonPublic Or BindingFlags.Instance).
                               Invoke(Application.OpenForms.OfType(Of mFrmMT2203)().First(), {17})
                           colKey = gFrmプリント範囲.CntFP.mcntFPcolBColor(5)
                           f.Close()
                       ElseIf TypeOf f Is FrmMT2203_設定 Then
                           Buttons(f).First(Function(b) b.Text = "背景色").PerformClick()
                           CType(If(blnOK, f.AcceptButton, f.CancelButton), Button).PerformClick()
                       Else
                           CType(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ColorDialog).Color = mcolPick
                           Buttons(f).First(Function(b) b.Text = "OK").PerformClick()
                       End If
                   End Sub)
        Return colKey
    End Function

    ''' <summary>The default 表示 colour (the globals outlive a run) and the shipped settings, which have no colours.</summary>
    Private Shared Sub Fresh()
        gcolB表示 = Color.LightSkyBlue
        WriteSettings()
    End Sub

    Private Shared Function Buttons(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) If(TypeOf x Is Button, {CType(x, Button)}, Buttons(x)))
    End Function

    <Fact>
    Public Sub Settings_ColourConfirmed_ReachesKeyRow_SettingsFileAndNextStart()
        OnUi(Sub()
                 Try
                     Fresh()
                     Assert.Equal(mcolPick.ToArgb(), RunSettings(True).ToArgb())
                     Assert.Equal(mcolPick.ToArgb(), gcolB表示.ToArgb())
                     Assert.Equal("#123456", ReadSettings().XmlB表示)
                     Assert.Equal("Black", ReadSettings().XmlF表示)

                     ' A new process starts with the default; the settings file brings the colour back.
                     gcolB表示 = Color.LightSkyBlue
                     Dim colKey As Color
                     RunProgram(Sub(f)
                                    colKey = gFrmプリント範囲.CntFP.mcntFPcolBColor(5)
                                    f.Close()
                                End Sub)
                     Assert.Equal(mcolPick.ToArgb(), colKey.ToArgb())
                 Finally
                     Fresh()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub Settings_Cancel_LeavesKeyRowGlobalsAndSettingsAsTheyWere()
        OnUi(Sub()
                 Fresh()
                 Assert.Equal(Color.LightSkyBlue, RunSettings(False))
                 Assert.Equal(Color.LightSkyBlue, gcolB表示)
                 Assert.Equal("LightSkyBlue", ReadSettings().XmlB表示)
             End Sub)
    End Sub

End Class
