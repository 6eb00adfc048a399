''' <summary>The Shift+F5 settings form (the settings issue's work).</summary>
Public Class FrmMT2203_設定
    Inherits Form
End Class
