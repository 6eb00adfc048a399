''' <summary>The print-range dialog (the dialog issue's work).</summary>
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

    Public Sub subFkey_Function()
    End Sub
End Class
