''' <summary>Runs RptMT2203_Out and shows, prints or exports it (the report issue's work).</summary>
Public Class mFrmRptPrint
    Inherits Form
End Class
