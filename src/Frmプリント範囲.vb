''' <summary>
''' The print-range dialog that every job starts in. mFrmMT2203 hands it the definition arrays, the
''' header and the keys before ShowDialog; it lays itself out from the arrays when it loads, raises
''' Frmプリント範囲_ShownGo once shown and Frmプリント範囲_Out with the number of each enabled key
''' (F1-F12 are 1-12, Shift+F1-F12 are 13-24), from the keyboard or a click on the key row.
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_ShownGo()

    Public mstr画面定義_File As String
    Public gudt項目Data() As udt項目Data
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public CntHP As New CntHP
    Public CntFP As New CntFP
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public chk1_1, chk1_2 As New CheckBox
    Public rbn1_1, rbn1_2, rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn3_1, rbn3_2, rbn3_3, rbn3_4 As New RadioButton
    Public lbl年月 As New Label
    Public txt店舗From, txt店舗To As New NnsTextBox.NnsTextBox
    Public txt年月From, txt年月To As New NnsTextBox.NnsTextBox
    Public txt日付From, txt日付To As New NnsTextBox.NnsTextBox
    Public txt大分類From, txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From, txt分類To As New NnsTextBox.NnsTextBox
    Public txt部門From, txt部門To As New NnsTextBox.NnsTextBox
    Public txt仕入先From, txt仕入先To As New NnsTextBox.NnsTextBox
    Public txtメーカーFrom, txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txtクラスFrom, txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt商品From, txt商品To As New NnsTextBox.NnsTextBox
    Public txt担当者From, txt担当者To As New NnsTextBox.NnsTextBox
    Public txt得意先From, txt得意先To As New NnsTextBox.NnsTextBox
    Public txt委託From, txt委託To As New NnsTextBox.NnsTextBox
    Public txtレポートFrom, txtレポートTo As New NnsTextBox.NnsTextBox
    Public txtレジFrom, txtレジTo As New NnsTextBox.NnsTextBox
    Public txt品番From, txt品番To As New NnsTextBox.NnsTextBox
    Public txtカラーFrom, txtカラーTo As New NnsTextBox.NnsTextBox
    Public txtサイズFrom, txtサイズTo As New NnsTextBox.NnsTextBox
    Public txt季節From, txt季節To As New NnsTextBox.NnsTextBox
    Public txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox
    Public txt年月日２From, txt年月日２To As New NnsTextBox.NnsTextBox
    Public txt年月日３From, txt年月日３To As New NnsTextBox.NnsTextBox
    Public txt年月日４From, txt年月日４To As New NnsTextBox.NnsTextBox

    ''' <summary>Item index of the base date in gudt項目Data, and the 担当者 key.</summary>
    Const C_日付 As Integer = 3
    Const C_F担当 As Integer = 13

    ''' <summary>
    ''' Label and boxes of each item, by its index in gudt項目Data: 1 店舗 2 年月 3 日付 4 大分類 5 分類
    ''' 6 部門 7 仕入先 8 メーカー 9 商品 10 得意先 11 担当者 12 クラス 13 委託 14 レポート 15 レジ 16 品番
    ''' 17 カラー 18 サイズ 19 季節 20-23 年月日 to 年月日４ (the numbering of mFrmMT2203 and the report).
    ''' </summary>
    Private ReadOnly mtxtFrom(), mtxtTo() As NnsTextBox.NnsTextBox
    Private ReadOnly mlbl項目(23), mlblKara(23) As Label
    ''' <summary>0 the check group 1 (chk1_*), 1 to 3 the radio groups 1 to 3 (rbn1_* to rbn3_*); six options each.</summary>
    Private ReadOnly mgbx(3) As GroupBox
    Private ReadOnly mbtnOpt()() As ButtonBase

    ''' <summary>Builds the controls only; nothing else needs to be set up. The layout is done by Load.</summary>
    Public Sub New()
        gcntFP = CntFP
        Text = gstrPGMID
        KeyPreview = True
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(830, 690)
        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom,
            txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo,
            txt委託To, txtレポートTo, txtレジTo, txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
        For intI As Integer = 1 To 23
            mlbl項目(intI) = If(intI = 2, lbl年月, New Label)
            mlbl項目(intI).AutoSize = True
            mlblKara(intI) = New Label With {.Text = "～", .AutoSize = True}
            Controls.AddRange({mlbl項目(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI)})
        Next
        mbtnOpt = {New ButtonBase() {chk1_1, chk1_2, New CheckBox, New CheckBox, New CheckBox, New CheckBox},
                   New ButtonBase() {rbn1_1, rbn1_2, New RadioButton, New RadioButton, New RadioButton, New RadioButton},
                   New ButtonBase() {rbn2_1, rbn2_2, rbn2_3, rbn2_4, New RadioButton, New RadioButton},
                   New ButtonBase() {rbn3_1, rbn3_2, rbn3_3, rbn3_4, New RadioButton, New RadioButton}}
        For intG As Integer = 0 To 3
            mgbx(intG) = New GroupBox
            mgbx(intG).Controls.AddRange(mbtnOpt(intG))
            Controls.Add(mgbx(intG))
        Next
        Controls.AddRange({CntHP, CntFP})
        AddHandler CntFP.mcntFP_Click, AddressOf subKey_処理
    End Sub

    ''' <summary>
    ''' Lays the items and groups out from the arrays that Shown handed in. The base date starts at the
    ''' server date; a processing store other than 99999 is fixed in the store box.
    ''' </summary>
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        glngIni担当者 = modMT2203.glngIni担当者
        For intI As Integer = 1 To 23
            With gudt項目Data(intI)
                mlbl項目(intI).Text = Trim(.mstrName)
                mlbl項目(intI).Location = New Point(.mintPosX, .mintPosY)
                mtxtFrom(intI).SetBounds(.mintPosX + 130, .mintPosY - 3, Math.Max(50, .mintNnsMaxByte * 9 + 12), mtxtFrom(intI).Height)
                mlblKara(intI).Location = New Point(mtxtFrom(intI).Right + 6, .mintPosY)
                mtxtTo(intI).SetBounds(mtxtFrom(intI).Right + 30, .mintPosY - 3, mtxtFrom(intI).Width, mtxtFrom(intI).Height)
                For Each txt In {mtxtFrom(intI), mtxtTo(intI)}
                    If .mintNnsMaxByte > 0 Then txt.MaxLength = .mintNnsMaxByte
                Next
                mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                mtxtTo(intI).Text = CStr(.mlngInitTo)
                mlbl項目(intI).Visible = .mintFlag = 1
                mtxtFrom(intI).Visible = .mintFlag = 1
                mlblKara(intI).Visible = .mintFlag = 1 AndAlso .mintToTxtFlag = 1
                mtxtTo(intI).Visible = mlblKara(intI).Visible
            End With
        Next
        txt日付From.Text = Format(gintSTART_Date, "0000/00/00")
        If gintIni処理店舗 <> 99999 Then
            ' Only the common store chooses stores; any other store works on itself alone.
            txt店舗From.Text = CStr(gintIni処理店舗)
            txt店舗From.Enabled = False
            txt店舗To.Visible = False
            mlblKara(1).Visible = False
        End If
        For intG As Integer = 0 To 3
            subGroup_Set(intG, If(intG = 0, gudtチェックボックス項目Data(1), gudtラジオボックス項目Data(intG)))
        Next
    End Sub

    ''' <summary>One group box: caption, place and size, and each option's label, place, shown flag and check.</summary>
    Private Sub subGroup_Set(ByVal intG As Integer, ByVal udt As udtボックス項目Data)
        With udt
            mgbx(intG).Text = Trim(.mstrGbxNm)
            mgbx(intG).SetBounds(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
            mgbx(intG).Visible = .mintFlag = 1
            Dim blnFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag}
            Dim intX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X}
            Dim intY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y}
            Dim strNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6}
            Dim blnChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk}
            For intI As Integer = 0 To 5
                Dim btn As ButtonBase = mbtnOpt(intG)(intI)
                btn.Text = Trim(strNm(intI))
                btn.Location = New Point(intX(intI), intY(intI))
                btn.AutoSize = True
                btn.Visible = blnFlag(intI)
                If intG = 0 Then DirectCast(btn, CheckBox).Checked = blnChk(intI) Else DirectCast(btn, RadioButton).Checked = blnChk(intI)
            Next
        End With
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    ''' <summary>F1-F12 are keys 1-12, with Shift 13-24.</summary>
    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 OrElse e.Control OrElse e.Alt Then Exit Sub
        e.Handled = True
        subKey_処理(e.KeyCode - Keys.F1 + If(e.Shift, 13, 1))
    End Sub

    ''' <summary>
    ''' Runs key intKey when its Fkey is set: the output keys 5 to 8 check the inputs first (the
    ''' handler then refuses on mblnERR_On), 13 changes the operator; then Out is raised.
    ''' </summary>
    Private Sub subKey_処理(ByVal intKey As Integer)
        If Not Fkey(intKey) Then Exit Sub
        If intKey >= 5 AndAlso intKey <= 8 Then sub入力チェック()
        If intKey = C_F担当 Then sub担当者変更()
        RaiseEvent Frmプリント範囲_Out(intKey)
    End Sub

    ''' <summary>Applies Fkey to the key row: a key is enabled exactly when its Fkey is set.</summary>
    Public Sub subFkey_Function()
        For intI As Integer = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    ''' <summary>
    ''' Checks the shown boxes: whole numbers (the base date a real yyyy/MM/dd date) and From not above
    ''' To. The first wrong box is marked and takes the focus; mblnERR_On tells whether there was one.
    ''' </summary>
    Private Sub sub入力チェック()
        Dim txtErr As TextBox = Nothing
        Dim lngFrom, lngTo As Long
        For intI As Integer = 1 To 23
            mtxtFrom(intI).BackColor = SystemColors.Window
            mtxtTo(intI).BackColor = SystemColors.Window
            If txtErr IsNot Nothing OrElse Not mtxtFrom(intI).Visible Then Continue For
            If Not fnc値取得(intI, mtxtFrom(intI), lngFrom) Then
                txtErr = mtxtFrom(intI)
            ElseIf mtxtTo(intI).Visible AndAlso Not fnc値取得(intI, mtxtTo(intI), lngTo) Then
                txtErr = mtxtTo(intI)
            ElseIf mtxtTo(intI).Visible AndAlso lngFrom > lngTo Then
                txtErr = mtxtFrom(intI)
            End If
        Next
        mblnERR_On = txtErr IsNot Nothing
        If mblnERR_On Then
            txtErr.BackColor = Color.LightPink
            txtErr.Focus()
        End If
    End Sub

    ''' <summary>The box's value, the base date as yyyyMMdd; False when it is no whole number or date.</summary>
    Private Function fnc値取得(ByVal intI As Integer, ByVal txt As TextBox, ByRef lngValue As Long) As Boolean
        Dim dte As Date
        If intI <> C_日付 Then Return Long.TryParse(txt.Text, Globalization.NumberStyles.None, Nothing, lngValue)
        If Not Date.TryParseExact(txt.Text, "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dte) Then Return False
        lngValue = CLng(dte.ToString("yyyyMMdd"))
        Return True
    End Function

    ''' <summary>
    ''' Shift+F1: asks for an operator code and looks it up in the operator master. A known code
    ''' becomes glngIni担当者 (F1 hands it on to be saved) with its level, and shows in the header.
    ''' </summary>
    Private Sub sub担当者変更()
        Dim strCode As String = fnc担当者入力()
        Dim intCode As Integer
        If strCode = "" Then Exit Sub
        If Integer.TryParse(strCode, intCode) AndAlso gobjTanto.fnc担当者_get(intCode) Then
            glngIni担当者 = intCode
            gintIni担当Level = gobjTanto.mintTANTO_LEVEL
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "#0")
            CntHP.mcntHP_Disp()
        Else
            MsgBox("担当者 " & strCode & " は登録されていません。")
        End If
    End Sub

    ''' <summary>A small modal form that asks for the operator code; "" when cancelled.</summary>
    Private Function fnc担当者入力() As String
        Using frm As New Form With {.Text = "担当者", .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                                    .ClientSize = New Size(260, 80), .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False}
            Dim txt As New NnsTextBox.NnsTextBox With {.Location = New Point(110, 12), .Width = 60, .MaxLength = 5}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(50, 44)}
            Dim btnCancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Location = New Point(140, 44)}
            frm.Controls.AddRange({New Label With {.Text = "担当者コード:", .AutoSize = True, .Location = New Point(10, 15)}, txt, btnOK, btnCancel})
            frm.AcceptButton = btnOK
            frm.CancelButton = btnCancel
            Return If(frm.ShowDialog(Me) = DialogResult.OK, Trim(txt.Text), "")
        End Using
    End Function
End Class
