''' <summary>
''' Runs RptMT2203_Out on gdtbMain and, by gintPrintType, shows it in the viewer until the user closes
''' this form (1), prints it on the printer of the screen definition or else of the settings (2), or
''' writes it as PDF to gobjCommDB.mstrCSV_Write_File_Name (3).
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Private ReadOnly mViewer As New DataDynamics.ActiveReports.Viewer With {.Dock = DockStyle.Fill}
    Private mRpt As RptMT2203_Out

    Public Sub New()
        Text = gstrPGMID & Replace(gHeaderTitle, " ", "")
        Size = New Size(1200, 860)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(mViewer)
    End Sub

    Private Sub mFrmRptPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        subPrintSEQ_Get()
        mRpt = New RptMT2203_Out
        mRpt.Run()
        If gintPrintType = 1 Then mViewer.Document = mRpt.Document
    End Sub

    ''' <summary>Printing and PDF need no window: they run once the form is up, and it closes.</summary>
    Private Sub mFrmRptPrint_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Select Case gintPrintType
            Case 2
                mRpt.Document.Print(If(Len(Trim(gstrPrinterNm)) > 0, gstrPrinterNm, gstrIniプリンター))
                Close()
            Case 3
                mRpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                Close()
        End Select
    End Sub

    ''' <summary>Takes the program's next print sequence number, 1 to 999 and then 1 again.</summary>
    Private Sub subPrintSEQ_Get()
        Using cmd As New NpgsqlCommand("UPDATE prtseq SET seq_no = CASE WHEN seq_no >= 999 THEN 1 ELSE seq_no + 1 END WHERE pgmid = @pgmid RETURNING seq_no", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("pgmid", gstrPGMID)
            gobjCommDB.mintPrintSEQ_999 = CInt(cmd.ExecuteScalar())
        End Using
    End Sub

End Class
