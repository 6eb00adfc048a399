''' <summary>
''' The dialog's function-key row: keys 1 to 12 in the upper row, their Shift layer 13 to 24 in the
''' lower one, a message line and a progress bar. Each key shows its label and caption in its
''' colours and is enabled by mcntFPintF_FUNC; a click raises mcntFP_Click with the key number.
''' </summary>
Public Class CntFP
    Inherits UserControl

    Public Event mcntFP_Click(ByVal intKey As Integer)

    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    ''' <summary>(0) the maximum and (1) the value of the progress bar.</summary>
    Public mcntFPintPbar(1) As Integer

    Private ReadOnly mbtnKey(24) As Button
    Private ReadOnly mlblMsg As New Label With {.Location = New Point(6, 4), .Size = New Size(560, 20), .ForeColor = Color.Red}
    Private ReadOnly mpbr As New ProgressBar With {.Location = New Point(580, 4), .Size = New Size(240, 18)}

    Public Sub New()
        Height = 126
        Dock = DockStyle.Bottom
        Controls.AddRange({mlblMsg, mpbr})
        For intI As Integer = 1 To 24
            Dim intKey As Integer = intI
            Dim intK As Integer = (intI - 1) Mod 12
            ' Gaps after every fourth key, as on the keyboard.
            mbtnKey(intI) = New Button With {.Tag = intI, .TabStop = False, .Size = New Size(64, 46),
                .Location = New Point(6 + intK * 66 + (intK \ 4) * 8, If(intI <= 12, 28, 76))}
            AddHandler mbtnKey(intI).Click, Sub() RaiseEvent mcntFP_Click(intKey)
            Controls.Add(mbtnKey(intI))
        Next
        mcntFP_Init()
    End Sub

    ''' <summary>Clears every key, the message and the progress values.</summary>
    Public Sub mcntFP_Init()
        For intI As Integer = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub

    ''' <summary>1 shows the keys, 5 the message, 6 the progress.</summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Select Case intMode
            Case 1
                For intI As Integer = 1 To 24
                    Dim strL As String = Trim(mcntFPstrL_NAME(intI))
                    ' The lower row is the Shift layer, so its labels say so.
                    If strL <> "" AndAlso intI > 12 Then strL = "Shift+" & strL
                    With mbtnKey(intI)
                        .Text = If(strL = "", "", strL & vbCrLf & mcntFPstrB_NAME(intI))
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                        .Enabled = mcntFPintF_FUNC(intI)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
            Case 6
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
                ' Extraction and report run without pumping messages, so the bar paints itself now.
                mpbr.Refresh()
        End Select
    End Sub
End Class
