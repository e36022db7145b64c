Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The settings form: the report's printer, picked from the installed printers or typed. It is
''' saved as Xmlプリンター of the screen definition and shown in the header at once.
''' </summary>
Public Class FrmSK5108_設定
    Inherits Form

    Private ReadOnly mcbo As New ComboBox With {.Left = 100, .Top = 20, .Width = 300}
    Private ReadOnly mbtnOK As New Button With {.Text = "OK", .Left = 220, .Top = 60, .DialogResult = DialogResult.OK}
    Private ReadOnly mbtnCancel As New Button With {.Text = "キャンセル", .Left = 310, .Top = 60, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = gstrPGMID & " 設定"
        ClientSize = New Size(420, 100)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(New Label With {.Text = "プリンター", .Left = 12, .Top = 23, .Width = 85})
        Controls.AddRange({mcbo, mbtnOK, mbtnCancel})
        AcceptButton = mbtnOK
        CancelButton = mbtnCancel
        For Each strName As String In Drawing.Printing.PrinterSettings.InstalledPrinters
            mcbo.Items.Add(strName)
        Next
        mcbo.Text = gstrPrinterNm
        AddHandler mbtnOK.Click, Sub() subSave(mcbo.Text.Trim)
    End Sub

    ''' <summary>Writes the printer into the screen definition file; gstrPrinterNm and the header follow.</summary>
    Private Sub subSave(ByVal strPrinter As String)
        My.Forms.mFrmSK5108.mXml画面定義.Xmlプリンター = strPrinter
        Using sw As New StreamWriter(gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Dim serializer As New XmlSerializer(GetType(mFrmSK5108.XmlData))
            serializer.Serialize(sw, My.Forms.mFrmSK5108.mXml画面定義)
        End Using
        gstrPrinterNm = strPrinter
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = strPrinter
        gFrmプリント範囲.CntHP.mcntHP_Disp()
    End Sub

End Class
