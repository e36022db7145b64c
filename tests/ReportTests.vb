''' <summary>Preview, print, PDF, settings, and the report's own rules, on db/sample.sql.</summary>
Public Class ReportTests

    Private Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>The texts of a page as drawn, in order.</summary>
    Private Shared Function Texts(ByVal doc As DataDynamics.ActiveReports.Document, ByVal intPage As Integer) As List(Of String)
        ' Only items of kind 0 carry text here, and they come back in the order the page holds
        ' them, which is drawing order rather than column order.
        Return doc.Pages(intPage).Items.Where(Function(i) i.Kind = 0).Select(Function(i) i.Text).ToList()
    End Function

    Private Shared Function Message() As String
        ' The message shown by the print range screen is the text of the first Label in CntFP, and
        ' it is read on the UI thread.
        Return UI.Run(Function() gFrmプリント範囲.CntFP.Controls.OfType(Of Label).First().Text)
    End Function

    <Fact>
    Public Sub F5_PreviewShowsCriteriaHeadingsRowsAndTotals()
        QueryTests.StartAll()
        UI.Key(5)
        Dim frm = UI.WaitForm(Of mFrmRptPrint)()
        Dim doc = UI.Run(Function() frm.Controls.OfType(Of DataDynamics.ActiveReports.Viewer).First().Document)
        ' The first page is saved at 96 dpi for viewing by eye, and nothing asserts on the image.
        UI.Run(Sub() doc.PageImage(0, 96).Save("/tmp/sk5108-preview.png"))
        Dim lst = Texts(doc, 0)
        ' The headings are the text items whose Top is within 0.01 of 1.92, sorted by Left, so
        ' this checks the columns from left to right; 構成比 appears twice.
        Assert.Equal({"ｱｲﾃﾑ", "名称", "店舗合計", "店売率", "売上上代", "実売上", "構成比", "売上下代", "在庫上代", "構成比", "ロス額", "オフ率", "粗利額", "粗利率", "在庫回転", "ロス率"},
                     doc.Pages(0).Items.Where(Function(i) i.Kind = 0 AndAlso Math.Abs(i.Top - 1.92) < 0.01).OrderBy(Function(i) i.Left).Select(Function(i) i.Text).ToArray())
        Assert.Contains(lst, Function(t) t.StartsWith("店舗コード:"))
        Assert.Contains("自由選択", lst)
        Assert.Contains("2026/11/21", lst)
        '97 / department 10: 店舗合計 28,000, 店売率 46%, 売上上代 15,000, 実売上 13,000, 構成比 81%, ... 在庫回転 200.00, ロス率 15%
        Dim intRow = lst.IndexOf("メンズ")
        ' Drawing order differs from heading order, so the fifteen texts from "メンズ" on follow the
        ' report's layout order, with 店舗合計 near the end.
        Assert.Equal({"メンズ", "15,000", "13,000", "4,500", "100,000", "2,000", "13%", "8,500", "65%", "200.00", "74%", "81%", "46%", "28,000", "15%"}, lst.Skip(intRow).Take(15).ToArray())
        Assert.Contains("WEAR", lst)
        Assert.Contains("ZAKKA", lst)
        Assert.Contains("etc", lst)
        ' アウトレット合計 is looked for on every page, not just the first.
        Assert.Contains("アウトレット合計", doc.Pages.SelectMany(Function(p) p.Items).Select(Function(i) i.Text))
        Assert.Contains(doc.Pages(0).Items, Function(i) i.Kind = 3)
        UI.Run(Sub() frm.Close())
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub F6_PrintsOnThePrinter_F17_ChoosesIt()
        Dim strOut As String = Path.Combine("/var/spool/cups-pdf", Environment.UserName)
        QueryTests.StartAll()
        ' An unknown printer name makes F6 fail with message 47 before a real printer is chosen.
        UI.Run(Sub() gstrPrinterNm = "NOPRINTER")
        UI.Key(6)
        Assert.Equal("プリンター NOPRINTER に印刷できませんでした。", UI.AnswerMsgBox())
        UI.Key(17)
        Dim frm = UI.WaitForm(Of FrmSK5108_設定)()
        UI.Run(Sub()
                   frm.Controls.OfType(Of ComboBox).First().Text = "PDF"
                   frm.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
               End Sub)
        UI.Wait(Function() Not frm.Visible, "settings closed")
        ' Choosing PDF in the settings changes both the global printer and entry 11 of CntHP's
        ' names.
        Assert.Equal({"PDF", "PDF"}, UI.Run(Function() {gstrPrinterNm, gFrmプリント範囲.CntHP.mcntHP_NAME(11)}))
        Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", File.ReadAllText(UI.DefFile, SJIS))
        ' The files already in the spool folder are counted first, so only a new file counts as
        ' the printout; a missing folder counts as zero.
        Dim intBefore As Integer = If(Directory.Exists(strOut), Directory.GetFiles(strOut).Length, 0)
        UI.Key(6)
        UI.Wait(Function() Message() = "印刷が終了しました。", "message 25")
        UI.Wait(Function() Directory.Exists(strOut) AndAlso Directory.GetFiles(strOut).Length > intBefore, "printed file")
        UI.EndApp()
        ' Restarting from the saved definition shows that the printer choice persists.
        UI.StartApp(File.ReadAllText(UI.DefFile, SJIS))
        Assert.Equal("PDF", UI.Run(Function() gstrPrinterNm))
        UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"))
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub F7_WritesThePdf_CancelWritesNothing_NoDataHasNoPreview()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "sk5108.pdf")
        If File.Exists(strFile) Then File.Delete(strFile)
        QueryTests.StartAll()
        UI.Key(7)
        ' Answering Nothing cancels the dialog, and DoEvents lets the handler finish before the
        ' test checks that no file was written.
        UI.AnswerFileDialog(Nothing)
        UI.Run(Sub() Application.DoEvents())
        Assert.False(File.Exists(strFile))
        UI.Key(7)
        ' The path under /proc cannot be written, so the write error message must appear.
        UI.AnswerFileDialog("/proc/sk5108.pdf")
        Assert.Equal("ファイルの書込みでエラーが発生しました。", UI.AnswerMsgBox())
        UI.Key(7)
        UI.AnswerFileDialog(strFile)
        ' The wait also requires the preview form to be gone, so the PDF is finished before it is
        ' read.
        UI.Wait(Function() File.Exists(strFile) AndAlso Not UI.Forms().Any(Function(f) TypeOf f Is mFrmRptPrint), "pdf")
        Dim strPdf As String = Text.Encoding.ASCII.GetString(File.ReadAllBytes(strFile))
        Assert.StartsWith("%PDF-1.4", strPdf)
        ' The page tree lists two page objects, so the PDF has exactly two pages.
        Assert.Contains("/Type /Pages /Kids [3 0 R 6 0 R ] /Count 2", strPdf)
        Assert.Equal("2", UI.Run(Function() gobjCommDB.Xml初期設定.XmlPrintNo))
        ' Choosing stores again through the store selection form leaves F5 with no matching rows,
        ' which gives the no-data message and no preview form.
        UI.Post(Sub() gFrmプリント範囲.Sub店舗自由選択())
        UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"))
        UI.Key(5)
        Assert.Equal("該当するデータがありません。", UI.AnswerMsgBox())
        UI.Run(Sub() Application.DoEvents())
        Assert.DoesNotContain(UI.Forms(), Function(f) TypeOf f Is mFrmRptPrint)
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub ReportRules_RatiosGroupsStripesAndCriteriaOrder()
        UI.StartApp(QueryTests.Def("Xml店舗", "0011"))
        UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"))
        Dim doc = UI.Run(Function()
                             gdtbMain.Clear()
                             gdtbTotal.Clear()
                             ' Each array fills eleven columns of gdtbMain, with zeros put in as
                             ' the fifth and tenth values; row 97/92 is all zeros after its class.
                             For Each r In {({97, 10, 1, 0, 100, 50, 20, -5, 10}), ({97, 91, 2, 80, 100, 50, 20, 5, 0}), ({97, 92, 2, 80, 0, 0, 0, 0, 0}), ({98, 10, 1, 10, 10, 10, 1, 1, 1})}
                                 gdtbMain.Rows.Add(r(0), r(1), r(2), r(3), 0, r(4), r(5), r(6), r(7), 0, r(8))
                             Next
                             gdtbTotal.Rows.Add(97, 100, 10)
                             gintDateSA = 30
                             ' The report is built and run on the UI thread from the tables and
                             ' gintDateSA set just above.
                             Dim rpt As New RptSK5108_Out
                             rpt.Run()
                             Return rpt.Document
                         End Function)
        Dim lstItems = doc.Pages(0).Items
        Dim lst = lstItems.Where(Function(i) i.Kind = 0).Select(Function(i) i.Text).ToList()
        'row 97/10: TURKEI 0 leaves 店売率 blank, LOSS -5 leaves both loss ratios blank; ZUKEI share 10 of 10
        Dim intRow = lst.IndexOf("メンズ")
        Assert.Equal({"100", "50", "0", "10", "-5", "", "20", "40%", "3.00", "100%", "50%", "", "0", ""}, lst.Skip(intRow + 1).Take(14).ToArray())
        'a group per class and group: WEAR under 97 and again under 98, ZAKKA once
        Assert.Equal(2, lst.Where(Function(t) t = "WEAR").Count)
        Assert.Equal(1, lst.Where(Function(t) t = "ZAKKA").Count)
        'stripes restart with each class: three rows of 97, then 98 starts again with WhiteSmoke
        Assert.Equal({Color.WhiteSmoke, Color.White, Color.WhiteSmoke, Color.WhiteSmoke}, lstItems.Where(Function(i) i.Kind = 2).Select(Function(i) i.Color).ToArray())
        'criteria rows by POSY: store (flag 11), season, 店頭投入日, 在庫基準日, 売上対象期間
        Dim lstNames = lstItems.Where(Function(i) i.Kind = 0 AndAlso i.Left < 1 AndAlso i.Top > 0.9 AndAlso i.Top < 1.8).OrderBy(Function(i) i.Top).Select(Function(i) i.Text.Trim).ToArray()
        Assert.Equal({"店舗コード:", "シーズン:", "店頭投入日", "在庫基準日:", "売上対象期間:"}, lstNames)
        UI.EndApp()
    End Sub

End Class
