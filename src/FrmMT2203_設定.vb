''' <summary>
''' The Shift+F5 settings form: the back and fore colours of the output keys F5 表示, F6 即印字,
''' F7 ＰＤＦ and F8 ＣＳＶ, each chosen with a colour dialog. OK puts them into the globals and the key
''' row (the caller redraws it); psb共通終了 keeps them in the settings file. Cancel changes nothing.
''' </summary>
Public Class FrmMT2203_設定
    Inherits Form

    ''' <summary>One sample per key 5 to 8, coloured as the key will be.</summary>
    Dim mlbl見本(8) As Label

    Public Sub New()
        Text = gstrPGMID & " 設定"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(330, 175)
        Dim strName() As String = {"表示", "即印字", "ＰＤＦ", "ＣＳＶ"}
        Dim colB() As Color = {gcolB表示, gcolB即印字, gcolBＰＤＦ, gcolBＣＳＶ}
        Dim colF() As Color = {gcolF表示, gcolF即印字, gcolFＰＤＦ, gcolFＣＳＶ}
        For intI As Integer = 5 To 8
            Dim lbl As New Label With {.Text = "F" & intI & " " & strName(intI - 5), .BackColor = colB(intI - 5), .ForeColor = colF(intI - 5),
                                       .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle,
                                       .Bounds = New Rectangle(10, 10 + (intI - 5) * 30, 110, 24)}
            Dim btnB As New Button With {.Text = "背景色", .Bounds = New Rectangle(130, 10 + (intI - 5) * 30, 90, 24)}
            Dim btnF As New Button With {.Text = "文字色", .Bounds = New Rectangle(230, 10 + (intI - 5) * 30, 90, 24)}
            AddHandler btnB.Click, Sub() lbl.BackColor = fnc色選択(lbl.BackColor)
            AddHandler btnF.Click, Sub() lbl.ForeColor = fnc色選択(lbl.ForeColor)
            mlbl見本(intI) = lbl
            Controls.AddRange({lbl, btnB, btnF})
        Next
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(130, 140, 90, 26)}
        Dim btnCancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(230, 140, 90, 26)}
        AddHandler btnOK.Click, AddressOf subOK
        Controls.AddRange({btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>The colour chosen in a colour dialog that opens on colOld; colOld when it is cancelled.</summary>
    Private Function fnc色選択(ByVal colOld As Color) As Color
        Using dlg As New ColorDialog With {.Color = colOld}
            Return If(dlg.ShowDialog(Me) = DialogResult.OK, dlg.Color, colOld)
        End Using
    End Function

    Private Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
        gcolB表示 = mlbl見本(5).BackColor : gcolF表示 = mlbl見本(5).ForeColor
        gcolB即印字 = mlbl見本(6).BackColor : gcolF即印字 = mlbl見本(6).ForeColor
        gcolBＰＤＦ = mlbl見本(7).BackColor : gcolFＰＤＦ = mlbl見本(7).ForeColor
        gcolBＣＳＶ = mlbl見本(8).BackColor : gcolFＣＳＶ = mlbl見本(8).ForeColor
        For intI As Integer = 5 To 8
            gFrmプリント範囲.CntFP.mcntFPcolBColor(intI) = mlbl見本(intI).BackColor
            gFrmプリント範囲.CntFP.mcntFPcolFColor(intI) = mlbl見本(intI).ForeColor
        Next
    End Sub

End Class
