''' <summary>
''' The function panel: keys 1 to 12 (F1 to F12) and 13 to 24 (Shift+F1 to F12), a message line
''' and a progress bar. A click on a key raises FP_Click with its number.
''' </summary>
Public Class CntFP
    Inherits UserControl

    ''' <summary>
    ''' All five arrays are indexed by key number, 1 to 24. Index 0 is reset by mcntFP_Init, but no
    ''' button uses it.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    ''' <summary>
    ''' Element (0) is the bar maximum and element (1) the current value. Both are read only by
    ''' cntsubFP_Disp(6).
    ''' </summary>
    Public mcntFPintPbar(1) As Integer

    Public Event FP_Click(ByVal intKey As Integer)

    Private ReadOnly mbtn(24) As Button
    Private ReadOnly mlblMsg As New Label With {.Left = 4, .Top = 4, .Width = 700, .Height = 18}
    Private ReadOnly mpbr As New ProgressBar With {.Left = 710, .Top = 4, .Width = 280, .Height = 16}

    Public Sub New()
        Height = 96
        Dock = DockStyle.Bottom
        Controls.Add(mlblMsg)
        Controls.Add(mpbr)
        For intI = 1 To 24
            Dim intKey As Integer = intI
            ' Keys 1–12 sit on the lower row (Top 60) and keys 13–24 on the upper row (Top 26), so
            ' each Shift key is directly above its plain key. For example, key 14 goes to column
            ' (14-1) Mod 12 = 1, at Left 4+83 = 87.
            mbtn(intI) = New Button With {.Width = 80, .Height = 34, .Left = 4 + ((intI - 1) Mod 12) * 83, .Top = If(intI > 12, 26, 60)}
            ' intKey is a fresh copy on each pass of the loop, so each handler raises its own key
            ' number and not the final value of intI.
            AddHandler mbtn(intI).Click, Sub() RaiseEvent FP_Click(intKey)
            Controls.Add(mbtn(intI))
        Next
        mcntFP_Init()
    End Sub

    Public Sub mcntFP_Init()
        For intI = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = Color.Black
        Next
        mcntFPstrMsg = ""
    End Sub

    ''' <summary>1 redraws the keys, 5 the message, 6 the progress bar.</summary>
    Public Sub cntsubFP_Disp(ByVal intType As Integer)
        Select Case intType
            Case 1
                For intI = 1 To 24
                    mbtn(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                    ' A key whose lower name is empty is hidden. A key is enabled only while its
                    ' mcntFPintF_FUNC flag is True.
                    mbtn(intI).Visible = mcntFPstrB_NAME(intI) <> ""
                    mbtn(intI).Enabled = mcntFPintF_FUNC(intI)
                    mbtn(intI).BackColor = mcntFPcolBColor(intI)
                    mbtn(intI).ForeColor = mcntFPcolFColor(intI)
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
            Case 6
                ' Both values are clamped to keep the ProgressBar from throwing. For example,
                ' (100, 150) shows 100 of 100, and a negative maximum becomes 0.
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 0)
                mpbr.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mpbr.Maximum))
        End Select
        ' Repaints the label at once, so a new message appears even while the caller is busy and
        ' no painting is being done.
        mlblMsg.Refresh()
    End Sub

End Class
