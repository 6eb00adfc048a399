''' <summary>Week, closing-day month and fiscal-year ranges of a date (the extraction issue's work).</summary>
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintEnd年日付 As Integer

    Public Sub Fnc日付範囲取得()
    End Sub

    Public Sub Fnc年月範囲取得()
    End Sub
End Class
