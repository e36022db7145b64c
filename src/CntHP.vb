''' <summary>The header panel: title, name, version, store, terminal, staff and printer.</summary>
Public Class CntHP
    Inherits UserControl

    Public mcntHP_NAME(11) As String
    Private ReadOnly mlbl(11) As Label

    Public Sub New()
        Height = 56
        Dock = DockStyle.Top
        BackColor = Color.Navy
        ' Label positions by index. Label 0 also gets the bold 14-point font set below.
        Dim intX() As Integer = {8, 8, 880, 420, 490, 560, 630, 700, 770, 0, 0, 420}
        Dim intY() As Integer = {4, 34, 34, 8, 8, 8, 8, 8, 8, 0, 0, 34}
        For intI = 0 To 11
            mlbl(intI) = New Label With {.Left = intX(intI), .Top = intY(intI), .AutoSize = True, .ForeColor = Color.White}
            Controls.Add(mlbl(intI))
        Next
        mlbl(0).Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
        mcntHP_Init()
    End Sub

    Public Sub mcntHP_Init()
        For intI = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    ''' <summary>
    ''' The labels change only when this runs; writing to mcntHP_NAME alone shows nothing.
    ''' </summary>
    Public Sub mcntHP_Disp()
        For intI = 0 To 11
            mlbl(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub

End Class
