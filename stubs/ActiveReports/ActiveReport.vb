' Stand-in for the commercial DataDynamics.ActiveReports report engine, which no package registry
' serves. It does the work the program relies on: the DataInitialize / FetchData loop, group breaks
' on the group headers' DataField, bound controls, group sums, page numbers, pagination, and pages
' drawn with System.Drawing for a viewer, a printer and a PDF file.
Imports System.Xml.Linq

Public Class ActiveReport

    Public Class FetchEventArgs
        Inherits EventArgs
        Public EOF As Boolean = True
    End Class

    Public Event DataInitialize As EventHandler
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public ReadOnly Property Sections As New SectionCollection
    Public ReadOnly Property Fields As New FieldCollection
    Public ReadOnly Property Document As New Document
    Public PageWidth As Single = 11.69
    Public PageHeight As Single = 8.27
    Public Margin As Single = 0.4

    ''' <summary>Reads the layout (sections and controls in order) from an embedded resource.</summary>
    Public Sub LoadLayout(ByVal typReport As Type, ByVal strResource As String)
        Dim doc As XDocument
        Using st = typReport.Assembly.GetManifestResourceStream(strResource)
            doc = XDocument.Load(st)
        End Using
        Dim root = doc.Root
        PageWidth = FncSng(root, "PageWidth", PageWidth)
        PageHeight = FncSng(root, "PageHeight", PageHeight)
        Margin = FncSng(root, "Margin", Margin)
        For Each xs In root.Elements("Section")
            Dim sec As Section
            Select Case CStr(xs.Attribute("Type"))
                Case "PageHeader" : sec = New PageHeader
                Case "PageFooter" : sec = New PageFooter
                Case "GroupHeader" : sec = New GroupHeader With {.DataField = CStr(xs.Attribute("DataField"))}
                Case "GroupFooter" : sec = New GroupFooter
                Case Else : sec = New Detail
            End Select
            sec.Name = CStr(xs.Attribute("Name"))
            sec.Height = FncSng(xs, "Height", 0)
            For Each xc In xs.Elements()
                Dim ctl As ARControl
                Select Case xc.Name.LocalName
                    Case "TextBox"
                        Dim txt As New TextBox
                        txt.OutputFormat = If(CStr(xc.Attribute("OutputFormat")), "")
                        txt.SummaryGroup = If(CStr(xc.Attribute("SummaryGroup")), "")
                        If xc.Attribute("SummaryType") IsNot Nothing Then txt.SummaryType = [Enum].Parse(GetType(SummaryType), xc.Attribute("SummaryType").Value)
                        If xc.Attribute("SummaryRunning") IsNot Nothing Then txt.SummaryRunning = [Enum].Parse(GetType(SummaryRunning), xc.Attribute("SummaryRunning").Value)
                        ctl = txt
                    Case "Line" : ctl = New Line
                    Case Else : ctl = New Label
                End Select
                ctl.Name = If(CStr(xc.Attribute("Name")), "")
                ctl.Left = FncSng(xc, "Left", 0)
                ctl.Top = FncSng(xc, "Top", 0)
                ctl.Width = FncSng(xc, "Width", 0)
                ctl.Height = FncSng(xc, "Height", 0)
                ctl.Text = If(CStr(xc.Attribute("Text")), "")
                ctl.DataField = If(CStr(xc.Attribute("DataField")), "")
                ctl.FontSize = FncSng(xc, "FontSize", 9)
                ctl.Bold = CStr(xc.Attribute("Bold")) = "True"
                ctl.Visible = CStr(xc.Attribute("Visible")) <> "False"
                Select Case CStr(xc.Attribute("Align"))
                    Case "Right" : ctl.Alignment = StringAlignment.Far
                    Case "Center" : ctl.Alignment = StringAlignment.Center
                End Select
                sec.Controls.Add(ctl)
            Next
            Sections.Add(sec)
        Next
    End Sub

    Private Shared Function FncSng(ByVal x As XElement, ByVal strName As String, ByVal sngDefault As Single) As Single
        Dim a = x.Attribute(strName)
        If a Is Nothing Then Return sngDefault
        Return Single.Parse(a.Value, Globalization.CultureInfo.InvariantCulture)
    End Function

    '--- the run ---
    Private mlstGroup As List(Of GroupHeader)
    Private mlstFooter As List(Of GroupFooter)
    Private mpage As Page
    Private msngY As Single
    Private mdicValues As Dictionary(Of String, Object)

    ''' <summary>Runs the report: fetches every record and lays the sections on pages.</summary>
    Public Sub Run()
        Document.Pages.Clear()
        Document.PageWidth = PageWidth
        Document.PageHeight = PageHeight
        mlstGroup = Sections.OfType(Of GroupHeader).ToList()
        mlstFooter = Sections.OfType(Of GroupFooter).ToList()
        mlstFooter.Reverse()          'footer i closes group header i
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Dim objKeys(mlstGroup.Count - 1) As Object
        Dim blnFirst As Boolean = True
        Do
            Dim args As New FetchEventArgs
            RaiseEvent FetchData(Me, args)
            If args.EOF Then Exit Do
            Dim dicNew = Fields.Snapshot()
            Dim intBreak As Integer = If(blnFirst, 0, mlstGroup.Count)
            For intG = 0 To mlstGroup.Count - 1
                If Not blnFirst AndAlso Not Equals(CStr(FncValue(dicNew, mlstGroup(intG).DataField)), CStr(objKeys(intG))) Then
                    intBreak = intG
                    Exit For
                End If
            Next
            If blnFirst Then
                mdicValues = dicNew
                subNewPage()
            Else
                subFooters(intBreak)
            End If
            mdicValues = dicNew
            For intG = intBreak To mlstGroup.Count - 1
                objKeys(intG) = FncValue(dicNew, mlstGroup(intG).DataField)
                subLay(mlstGroup(intG))
            Next
            For Each sec In Sections.OfType(Of Detail)
                subLay(sec)
            Next
            subAddSums()
            blnFirst = False
        Loop
        If blnFirst Then
            mdicValues = Fields.Snapshot()
            subNewPage()
        Else
            subFooters(0)
        End If
        subPageFooter()
    End Sub

    Private Shared Function FncValue(ByVal dic As Dictionary(Of String, Object), ByVal strField As String) As Object
        Dim obj As Object = Nothing
        If strField <> "" Then dic.TryGetValue(strField, obj)
        Return obj
    End Function

    ''' <summary>Lays the footers of the groups from the innermost down to intLevel, then resets their sums.</summary>
    Private Sub subFooters(ByVal intLevel As Integer)
        For intG = mlstGroup.Count - 1 To intLevel Step -1
            If intG < mlstFooter.Count Then subLay(mlstFooter(intG))
            For Each txt In FncSummaries()
                If txt.SummaryRunning <> SummaryRunning.All AndAlso txt.SummaryGroup = mlstGroup(intG).Name Then txt.Sum = 0
            Next
        Next
    End Sub

    Private Function FncSummaries() As IEnumerable(Of TextBox)
        Return Sections.SelectMany(Function(s) s.Controls.OfType(Of TextBox)).Where(Function(t) t.SummaryType = SummaryType.SubTotal)
    End Function

    Private Sub subAddSums()
        For Each txt In FncSummaries()
            Dim dec As Decimal
            If Decimal.TryParse(CStr(FncValue(mdicValues, txt.DataField)), dec) Then txt.Sum += dec
        Next
    End Sub

    ''' <summary>Binds the section's controls to the current values.</summary>
    Private Sub subBind(ByVal sec As Section)
        For Each ctl In sec.Controls
            Dim txt = TryCast(ctl, TextBox)
            If txt IsNot Nothing AndAlso txt.SummaryType = SummaryType.SubTotal Then
                txt.Text = FncFormat(txt.Sum, txt.OutputFormat)
            ElseIf ctl.DataField <> "" AndAlso (txt Is Nothing OrElse txt.SummaryType = SummaryType.None) Then
                Dim obj = FncValue(mdicValues, ctl.DataField)
                ctl.Text = If(txt Is Nothing, CStr(obj), FncFormat(obj, txt.OutputFormat))
            End If
        Next
    End Sub

    Private Shared Function FncFormat(ByVal obj As Object, ByVal strFormat As String) As String
        If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
        Dim dec As Decimal
        If strFormat <> "" AndAlso Decimal.TryParse(CStr(obj), dec) Then Return Format(dec, strFormat)
        Return CStr(obj)
    End Function

    ''' <summary>Formats a section and puts it on the page, starting a new page when it does not fit.</summary>
    Private Sub subLay(ByVal sec As Section)
        subBind(sec)
        sec.RaiseFormat()
        If msngY + sec.Height > FncBodyBottom() Then
            subPageFooter()
            subNewPage()
        End If
        subPut(sec)
    End Sub

    Private Function FncBodyBottom() As Single
        Dim sngFooter As Single = Sections.OfType(Of PageFooter).Sum(Function(s) s.Height)
        Return PageHeight - Margin - sngFooter
    End Function

    Private Sub subNewPage()
        mpage = New Page
        Document.Pages.Add(mpage)
        msngY = Margin
        For Each sec In Sections.OfType(Of PageHeader)
            subBind(sec)
            sec.RaiseFormat()
            subPut(sec)
        Next
    End Sub

    Private Sub subPageFooter()
        msngY = FncBodyBottom()
        For Each sec In Sections.OfType(Of PageFooter)
            subBind(sec)
            sec.RaiseFormat()
            subPut(sec)
        Next
    End Sub

    ''' <summary>Records what the section shows now at the current height of the page.</summary>
    Private Sub subPut(ByVal sec As Section)
        If sec.BackColor <> Color.Transparent Then
            mpage.Items.Add(New PageItem With {.Kind = 2, .Left = Margin, .Top = msngY, .Width = PageWidth - 2 * Margin, .Height = sec.Height, .Color = sec.BackColor})
        End If
        For Each ctl In sec.Controls.Where(Function(c) c.Visible)
            Dim item As New PageItem With {.Left = Margin + ctl.Left, .Top = msngY + ctl.Top, .Width = ctl.Width, .Height = ctl.Height,
                .Text = ctl.Text, .FontSize = ctl.FontSize, .Bold = ctl.Bold, .Alignment = ctl.Alignment, .Color = Color.Black}
            Dim txt = TryCast(ctl, TextBox)
            If TypeOf ctl Is Line Then
                item.Kind = 1
            ElseIf txt IsNot Nothing AndAlso txt.SummaryType = SummaryType.PageCount Then
                item.Kind = If(txt.SummaryRunning = SummaryRunning.None, 4, 3)
            End If
            mpage.Items.Add(item)
        Next
        Document.Bookmarks.AddRange(sec.Bookmarks)
        sec.Bookmarks.Clear()
        msngY += sec.Height
    End Sub

End Class
