''' <summary>
''' Runs RptSK5108_Out and, by gintPrintType, shows the preview (1), prints it (2) or writes the
''' PDF file chosen in gobjCommDB (3).
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Private ReadOnly mviewer As New DataDynamics.ActiveReports.Viewer With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Shows the current page as "page / total".
    ''' </summary>
    Private ReadOnly mlblPage As New Label With {.Width = 120, .Height = 24, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        Text = gstrPGMID & " " & gHeaderTitle
        ClientSize = New Size(1140, 820)
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
        Dim btnPrev As New Button With {.Text = "< 前頁"}, btnNext As New Button With {.Text = "次頁 >"}, btnClose As New Button With {.Text = "閉じる"}
        AddHandler btnPrev.Click, Sub() subPage(mviewer.PageIndex - 1)
        AddHandler btnNext.Click, Sub() subPage(mviewer.PageIndex + 1)
        AddHandler btnClose.Click, Sub() Close()
        pnl.Controls.AddRange({btnPrev, mlblPage, btnNext, btnClose})
        Controls.Add(mviewer)
        Controls.Add(pnl)
    End Sub

    Private Sub subPage(ByVal intPage As Integer)
        mviewer.ShowPage(intPage)
        ' PageIndex is zero-based, so index 0 of 12 pages reads "1 / 12".
        mlblPage.Text = (mviewer.PageIndex + 1) & " / " & mviewer.Document.Pages.Count
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        'SEQ: 前回の印刷番号 + 1（999 の次は 1）
        Dim intSEQ As Integer = CInt(Val(gobjCommDB.Xml初期設定.XmlPrintNo)) + 1
        If intSEQ > 999 Then intSEQ = 1
        gobjCommDB.mintPrintSEQ_999 = intSEQ
        ' Saved before the report runs, so the number advances even when printing or export fails.
        gobjCommDB.Xml初期設定.XmlPrintNo = CStr(intSEQ)

        Dim rpt As New RptSK5108_Out
        rpt.Run()
        Select Case gintPrintType
            Case 1
                mviewer.Document = rpt.Document
                subPage(0)
            Case 2
                ' A name in gstrPrinterNm overrides the configured printer.
                Dim strPrinter As String = If(gstrPrinterNm <> "", gstrPrinterNm, gstrIniプリンター)
                Try
                    rpt.Document.Print(strPrinter)
                Catch ex As Exception
                    'a printer that is not installed
                    MsgBox("プリンター " & strPrinter & " に印刷できませんでした。")
                End Try
                ' For print and PDF the form closes as soon as output ends, without showing a
                ' page.
                Close()
            ' Any value other than 1 or 2 exports a PDF, not only 3.
            Case Else
                Try
                    rpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                Catch ex As Exception
                    'a file that cannot be written, as the CSV reports it
                    If gobjCommDB.FncGET_MSG(20, 20) Then MsgBox(gobjCommDB.mstrMsg_1)
                End Try
                Close()
        End Select
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            ' KeyPreview brings these keys here before the focused control.
            Case Keys.PageDown : subPage(mviewer.PageIndex + 1)
            Case Keys.PageUp : subPage(mviewer.PageIndex - 1)
            Case Keys.Escape : Close()
        End Select
        MyBase.OnKeyDown(e)
    End Sub

End Class
