' Stand-in for the DataDynamics.ActiveReports report engine: the run's pages, drawn with
' System.Drawing for the viewer, printed through System.Drawing.Printing, or written to a PDF file
' whose pages are the drawn page images.
Imports System.Drawing.Printing
Imports System.IO

''' <summary>One thing on a page. Kind 0 text, 1 line, 2 filled band, 3 page number, 4 page count.</summary>
Public Class PageItem
    Public Kind As Integer
    Public Left, Top, Width, Height As Single
    Public Text As String
    Public FontSize As Single
    Public Bold As Boolean
    Public Alignment As StringAlignment
    Public Color As Color
End Class

Public Class Page
    Public ReadOnly Items As New List(Of PageItem)
End Class

Public Class Document
    Public ReadOnly Pages As New List(Of Page)
    Public ReadOnly Bookmarks As New List(Of String)
    Public PageWidth As Single
    Public PageHeight As Single

    ''' <summary>Draws page intIndex on g, sngScale pixels to the inch.</summary>
    Public Sub DrawPage(ByVal g As Graphics, ByVal intIndex As Integer, ByVal sngScale As Single)
        g.PageUnit = GraphicsUnit.Pixel
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For Each item In Pages(intIndex).Items
            Dim rect As New RectangleF(item.Left * sngScale, item.Top * sngScale, item.Width * sngScale, item.Height * sngScale)
            Select Case item.Kind
                Case 1
                    Using pen As New Pen(item.Color, Math.Max(1.0F, sngScale / 96))
                        g.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Bottom)
                    End Using
                Case 2
                    Using br As New SolidBrush(item.Color)
                        g.FillRectangle(br, rect)
                    End Using
                Case Else
                    Dim strText As String = item.Text
                    If item.Kind = 3 Then strText = CStr(intIndex + 1)
                    If item.Kind = 4 Then strText = CStr(Pages.Count)
                    ' Every text item is drawn in the one font face IPAGothic, only its size and
                    ' weight taken from the item, whereas the ActiveReports engine draws each
                    ' control in the font set on that control.
                    Using fnt As New Font("IPAGothic", item.FontSize * sngScale / 72.0F, If(item.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                          fmt As New StringFormat With {.Alignment = item.Alignment, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                        g.DrawString(strText, fnt, Brushes.Black, rect, fmt)
                    End Using
            End Select
        Next
    End Sub

    ''' <summary>Page intIndex as a white bitmap, sngScale pixels to the inch.</summary>
    Public Function PageImage(ByVal intIndex As Integer, ByVal sngScale As Single) As Bitmap
        Dim bmp As New Bitmap(CInt(PageWidth * sngScale), CInt(PageHeight * sngScale))
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            DrawPage(g, intIndex, sngScale)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Prints every page, as its drawn image, on the named printer (the default printer when the
    ''' name is empty). Landscape pages are turned onto portrait paper, as a printer turns them.
    ''' </summary>
    Public Sub Print(ByVal strPrinter As String)
        Dim intPage As Integer = 0
        Using pd As New PrintDocument
            If strPrinter <> "" Then pd.PrinterSettings.PrinterName = strPrinter
            AddHandler pd.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    Using bmp = PageImage(intPage, 150)
                        If PageWidth > PageHeight Then bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        e.Graphics.PageUnit = GraphicsUnit.Inch
                        e.Graphics.DrawImage(bmp, 0, 0, Math.Min(PageWidth, PageHeight), Math.Max(PageWidth, PageHeight))
                    End Using
                    intPage += 1
                    e.HasMorePages = intPage < Pages.Count
                End Sub
            pd.Print()
        End Using
    End Sub

    ''' <summary>Writes the pages to a PDF file, each page one JPEG image at 150 dpi.</summary>
    Public Sub ExportPdf(ByVal strFile As String)
        ' Each page goes into the PDF as a single 150 dpi JPEG picture, so the file holds no text
        ' to search or copy, unlike the ActiveReports PDF export, which writes text and lines as
        ' such.
        Dim lstObj As New List(Of Byte())
        Dim strKids As String = ""
        Dim sngW As Single = PageWidth * 72, sngH As Single = PageHeight * 72
        For intI = 0 To Pages.Count - 1
            Dim bytJpg As Byte()
            Dim intW, intH As Integer
            Using bmp = PageImage(intI, 150), ms As New MemoryStream
                bmp.Save(ms, Imaging.ImageFormat.Jpeg)
                bytJpg = ms.ToArray()
                intW = bmp.Width : intH = bmp.Height
            End Using
            Dim intPage As Integer = 3 + intI * 3
            strKids &= intPage & " 0 R "
            Dim strDraw As String = String.Format(Globalization.CultureInfo.InvariantCulture, "q {0} 0 0 {1} 0 0 cm /Im0 Do Q", sngW, sngH)
            lstObj.Add(Bytes(String.Format(Globalization.CultureInfo.InvariantCulture,
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0} {1}] /Resources << /XObject << /Im0 {2} 0 R >> >> /Contents {3} 0 R >>",
                sngW, sngH, intPage + 2, intPage + 1)))
            lstObj.Add(Bytes("<< /Length " & strDraw.Length & " >>" & vbLf & "stream" & vbLf & strDraw & vbLf & "endstream"))
            lstObj.Add(Concat(Bytes("<< /Type /XObject /Subtype /Image /Width " & intW & " /Height " & intH &
                " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & bytJpg.Length & " >>" & vbLf & "stream" & vbLf),
                bytJpg, Bytes(vbLf & "endstream")))
        Next
        lstObj.Insert(0, Bytes("<< /Type /Pages /Kids [" & strKids & "] /Count " & Pages.Count & " >>"))
        lstObj.Insert(0, Bytes("<< /Type /Catalog /Pages 2 0 R >>"))
        Using fs As New FileStream(strFile, FileMode.Create)
            Dim lstPos As New List(Of Long)
            fs.Write(Bytes("%PDF-1.4" & vbLf), 0, 9)
            For intI = 0 To lstObj.Count - 1
                lstPos.Add(fs.Position)
                Dim bytObj = Concat(Bytes((intI + 1) & " 0 obj" & vbLf), lstObj(intI), Bytes(vbLf & "endobj" & vbLf))
                fs.Write(bytObj, 0, bytObj.Length)
            Next
            Dim lngXref As Long = fs.Position
            Dim strTail As String = "xref" & vbLf & "0 " & (lstObj.Count + 1) & vbLf & "0000000000 65535 f " & vbLf
            For Each lngPos In lstPos
                strTail &= lngPos.ToString("0000000000") & " 00000 n " & vbLf
            Next
            strTail &= "trailer" & vbLf & "<< /Size " & (lstObj.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lngXref & vbLf & "%%EOF" & vbLf
            Dim bytTail = Bytes(strTail)
            fs.Write(bytTail, 0, bytTail.Length)
        End Using
    End Sub

    Private Shared Function Bytes(ByVal str As String) As Byte()
        Return Text.Encoding.ASCII.GetBytes(str)
    End Function

    Private Shared Function Concat(ByVal ParamArray arr As Byte()()) As Byte()
        Return arr.SelectMany(Function(b) b).ToArray()
    End Function
End Class

''' <summary>Shows one page of a document at a time.</summary>
Public Class Viewer
    Inherits Windows.Forms.Panel

    Private ReadOnly mpic As New Windows.Forms.PictureBox With {.SizeMode = Windows.Forms.PictureBoxSizeMode.AutoSize}
    Public Document As Document
    Public PageIndex As Integer

    Public Sub New()
        AutoScroll = True
        BackColor = Color.Gray
        Controls.Add(mpic)
    End Sub

    Public Sub ShowPage(ByVal intIndex As Integer)
        If Document Is Nothing OrElse Document.Pages.Count = 0 Then Exit Sub
        PageIndex = Math.Max(0, Math.Min(intIndex, Document.Pages.Count - 1))
        If mpic.Image IsNot Nothing Then mpic.Image.Dispose()
        mpic.Image = Document.PageImage(PageIndex, 96)
    End Sub
End Class
