''' <summary>
''' The aggregation form. The caller sets the criteria (gPara基本), the items to fetch (gPara取得),
''' the amounts (gPara明細) and the hints, then ShowDialog runs the query, fills gudtOutTable_1 and
''' closes by itself. 中止 (the button, F3 or Esc) sets gblnCancel and leaves the table empty.
''' </summary>
Public Class Frm集計明細
    Inherits Form

    ''' <summary>
    ''' One criterion per index. FncSQL reads index 1 as the date range and the mdic基本 keys as
    ''' column criteria. intGroup of 0 or more makes that column a group key, smaller numbers first.
    ''' </summary>
    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    ''' <summary>
    ''' blnGetFlag requests an item, and only mdic取得 keys give a query. Index 41 gives no query: its
    ''' flag adds the TOT1 columns, and each item's intTotal41 is the factor its amounts enter TOT1
    ''' with (0 leaves the item out).
    ''' </summary>
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure
    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure
    ''' <summary>
    ''' mdicHint picks index 4, 6 or 8 by table.
    ''' </summary>
    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    ''' <summary>
    ''' Nothing until the caller sets it, and it is never opened here, so it must be open before
    ''' ShowDialog.
    ''' </summary>
    Public gcnnMate As Npgsql.NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    ''' <summary>
    ''' When False, sub実行 sets Opacity to 0, so the dialog runs invisibly but stays modal.
    ''' </summary>
    Public gblnFrmDisp As Boolean
    ''' <summary>
    ''' Set by sub中止 or by a failed query; sub集計 checks it before each item and before handing over
    ''' its table.
    ''' </summary>
    Public gblnCancel As Boolean
    Public gPara基本(40) As udtPara基本
    Public gPara取得(60) As udtPara取得
    Public gPara明細(10) As udtPara明細
    Public gParaヒント(10) As udtParaヒント
    ''' <summary>
    ''' Used for criterion 26 instead of lngFrom/lngTo, compared as text.
    ''' </summary>
    Public gstrHINBANFrom As String = ""
    Public gstrHINBANTo As String = ""
    ''' <summary>
    ''' A Free flag, together with its criterion's blnWhereFlag, makes FncSQL test the matching SET
    ''' array with = ANY instead of a range; an empty array then matches no rows.
    ''' </summary>
    Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean
    Public mudtTENPO_SET, mudtBUMON_SET, mudtSIIRE_SET, mudtMAKER_SET, mudtKISETU_SET As Integer()
    Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer
    Public gudtOutTable_1 As New DataTable

    ''' <summary>基本 index: the column it filters or groups on ("t." the movement table, "s." the product master).</summary>
    Private Shared ReadOnly mdic基本 As New Dictionary(Of Integer, String) From {
        {3, "t.tenpo"}, {6, "s.bumon"}, {7, "s.siire"}, {8, "s.maker"}, {9, "s.class"}, {10, "t.jan"}, {11, "t.tanto"},
        {12, "t.tokui"}, {19, "s.itaku"}, {20, "t.regi"}, {26, "s.hinban"}, {27, "s.color"}, {28, "s.size"},
        {29, "s.kisetu"}, {30, "s.hinkubn"}, {35, "s.tounyu"}}
    ''' <summary>取得 index: output prefix, table, kubun (0 = all rows).</summary>
    Private Shared ReadOnly mdic取得 As New Dictionary(Of Integer, Tuple(Of String, String, Integer)) From {
        {1, Tuple.Create("ZAIKO", "zaikm", 0)}, {7, Tuple.Create("SIIRE", "sitzm", 1)}, {8, Tuple.Create("IDOU", "idotz", 1)},
        {9, Tuple.Create("HENPIN", "sitzm", 2)}, {10, Tuple.Create("CHOSEI", "idotz", 2)}, {11, Tuple.Create("URIAGE", "urtzm", 0)},
        {51, Tuple.Create("URIALL", "urtzm", 0)}}
    ''' <summary>
    ''' Each entry is an output suffix, and lowercased it is also the summed column: 2 gives "_DKEI"
    ''' and SUM(t.dkei).
    ''' </summary>
    Private Shared ReadOnly mdic明細 As New Dictionary(Of Integer, String) From {{2, "DKEI"}, {3, "UKEI"}, {4, "URKEI"}, {7, "SORI"}}
    ''' <summary>
    ''' zaikm has no entry, so stock queries carry no hint.
    ''' </summary>
    Private Shared ReadOnly mdicHint As New Dictionary(Of String, Integer) From {{"urtzm", 4}, {"sitzm", 6}, {"idotz", 8}}

    Private ReadOnly mbtn中止 As New Button With {.Text = "中止 (F3)", .Left = 110, .Top = 60, .Width = 100, .Height = 30}
    ''' <summary>
    ''' The running command, kept so sub中止 on the UI thread can cancel it; it is Nothing between
    ''' queries.
    ''' </summary>
    Private mcmd As Npgsql.NpgsqlCommand

    Public Sub New()
        Text = "集計中"
        ClientSize = New Size(320, 110)
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        KeyPreview = True
        Controls.Add(New Label With {.Text = "データを集計しています...", .Left = 20, .Top = 20, .Width = 280})
        Controls.Add(mbtn中止)
        AddHandler mbtn中止.Click, Sub() sub中止()
        ' Gives every intGroup -1, which keeps unset criteria out of the grouping.
        subPara_new()
    End Sub

    ''' <summary>Resets every parameter and makes gudtOutTable_1 a new empty table.</summary>
    Public Sub subPara_new()
        ' ReDim without Preserve drops every flag, range, factor and hint left by an earlier run
        ' of this shared instance.
        ReDim gPara基本(40), gPara取得(60), gPara明細(10), gParaヒント(10)
        For intI = 0 To 40
            ' -1 means not grouped, because 0 is a valid first group position.
            gPara基本(intI).intGroup = -1
        Next
        gstrHINBANFrom = "" : gstrHINBANTo = ""
        mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
        mudtTENPO_SET = {} : mudtBUMON_SET = {} : mudtSIIRE_SET = {} : mudtMAKER_SET = {} : mudtKISETU_SET = {}
        gblnCancel = False
        gudtOutTable_1 = New DataTable
    End Sub

    Private Sub sub中止()
        gblnCancel = True
        Try
            ' Cancelling makes the worker's reader throw, so the task ends faulted with gblnCancel
            ' already True and sub実行 shows no message. Exceptions from Cancel itself are dropped.
            mcmd?.Cancel()
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F3 OrElse e.KeyCode = Keys.Escape Then sub中止()
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' BeginInvoke waits until the dialog's message loop is running, so each ShowDialog starts
        ' one aggregation after the form is up.
        If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub実行))
    End Sub

    Private Sub sub実行()
        Opacity = If(gblnFrmDisp, 1, 0)
        ' The queries run on a pool thread while this loop pumps messages every 10 ms, so the
        ' button, F3 and Esc stay live.
        Dim tsk = Threading.Tasks.Task.Run(Sub() sub集計())
        Do Until tsk.IsCompleted
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' A failure is reported only when it was not caused by a cancel; either way the result
        ' ends empty.
        If tsk.IsFaulted AndAlso Not gblnCancel Then
            MsgBox(tsk.Exception.InnerException.Message)
            gblnCancel = True
        End If
        ' This also covers a cancel that arrives after sub集計 has assigned its table.
        If gblnCancel Then gudtOutTable_1 = New DataTable
        Close()
    End Sub

    ''' <summary>The grouped criteria in intGroup order.</summary>
    Private Function FncGroups() As List(Of Integer)
        ' Example: bumon (6) with intGroup 0 and tenpo (3) with intGroup 2 give [6, 3]; gaps in
        ' the numbers do not matter.
        Return mdic基本.Keys.Where(Function(k) gPara基本(k).intGroup >= 0).OrderBy(Function(k) gPara基本(k).intGroup).ToList()
    End Function

    ''' <summary>Runs one query per requested item and folds the rows into gudtOutTable_1.</summary>
    Private Sub sub集計()
        Dim lstGroup = FncGroups()
        Dim lst明細 = mdic明細.Keys.Where(Function(k) gPara明細(k).blnGetFlag).ToList()
        Dim lst取得 = mdic取得.Keys.Where(Function(k) gPara取得(k).blnGetFlag).ToList()
        Dim dtb As New DataTable
        Dim dtcKey As New List(Of DataColumn)
        For Each intK In lstGroup
            ' Strips the two-character prefix, so "s.bumon" becomes column GBUMON.
            Dim strCol As String = mdic基本(intK).Substring(2)
            dtcKey.Add(dtb.Columns.Add("G" & strCol.ToUpper, If(intK = 26, GetType(String), If(intK = 10, GetType(Long), GetType(Integer)))))
        Next
        ' The key lets rows with the same group values from different item queries merge through
        ' Rows.Find.
        If dtcKey.Count > 0 Then dtb.PrimaryKey = dtcKey.ToArray()
        Dim lstPrefix = lst取得.Select(Function(k) mdic取得(k).Item1).ToList()
        If gPara取得(41).blnGetFlag Then lstPrefix.Add("TOT1")
        For Each strPrefix In lstPrefix
            For Each intM In lst明細
                ' The default 0 lets a row created by one item's query be added to by another;
                ' SIIRE with amounts 2 and 3 gives SIIRE_DKEI and SIIRE_UKEI.
                dtb.Columns.Add(strPrefix & "_" & mdic明細(intM), GetType(Decimal)).DefaultValue = 0D
            Next
        Next

        For Each intItem In lst取得
            ' Checked only between queries; a running query is stopped through mcmd.Cancel.
            If gblnCancel Then Exit Sub
            Using cmd As New Npgsql.NpgsqlCommand With {.Connection = gcnnMate}
                cmd.CommandText = FncSQL(intItem, lstGroup, lst明細, cmd)
                mcmd = cmd
                Using rd = cmd.ExecuteReader()
                    Do While rd.Read()
                        Dim objKey(lstGroup.Count - 1) As Object
                        For intG = 0 To lstGroup.Count - 1
                            ' The first lstGroup.Count columns are the keys in lstGroup order, as
                            ' FncSQL selects them.
                            objKey(intG) = rd.GetValue(intG)
                        Next
                        ' With no groups the table holds one total row, created by the first row
                        ' any query returns.
                        Dim drw As DataRow = If(lstGroup.Count > 0, dtb.Rows.Find(objKey), If(dtb.Rows.Count > 0, dtb.Rows(0), Nothing))
                        If drw Is Nothing Then
                            drw = dtb.NewRow()
                            For intG = 0 To lstGroup.Count - 1
                                drw(intG) = objKey(intG)
                            Next
                            dtb.Rows.Add(drw)
                        End If
                        For intM = 0 To lst明細.Count - 1
                            ' Amounts follow the keys in lst明細 order.
                            Dim decX As Decimal = CDec(rd.GetValue(lstGroup.Count + intM))
                            Dim strSuffix As String = "_" & mdic明細(lst明細(intM))
                            drw(mdic取得(intItem).Item1 & strSuffix) = CDec(drw(mdic取得(intItem).Item1 & strSuffix)) + decX
                            If gPara取得(41).blnGetFlag AndAlso gPara取得(intItem).intTotal41 <> 0 Then
                                ' Example: SIIRE with factor 1 and 500, and HENPIN with factor -1
                                ' and 200, leave TOT1 at 300.
                                drw("TOT1" & strSuffix) = CDec(drw("TOT1" & strSuffix)) + decX * gPara取得(intItem).intTotal41
                            End If
                        Next
                    Loop
                End Using
                mcmd = Nothing
            End Using
        Next
        If Not gblnCancel Then gudtOutTable_1 = dtb
    End Sub

    ''' <summary>The query of one item: its hint right after SELECT, the criteria as parameters.</summary>
    Private Function FncSQL(ByVal intItem As Integer, ByVal lstGroup As List(Of Integer), ByVal lst明細 As List(Of Integer), ByVal cmd As Npgsql.NpgsqlCommand) As String
        Dim strTable As String = mdic取得(intItem).Item2
        Dim intKubun As Integer = mdic取得(intItem).Item3
        Dim intHint As Integer
        Dim strSQL As String = "SELECT "
        ' The hint goes in as is between "SELECT " and the first column.
        If mdicHint.TryGetValue(strTable, intHint) Then strSQL &= gParaヒント(intHint).strHinto
        Dim lstSel As New List(Of String)
        lstSel.AddRange(lstGroup.Select(Function(k) mdic基本(k)))
        ' Built before the amounts are added, so GROUP BY lists only the key columns.
        Dim strGroupBy As String = String.Join(", ", lstSel)
        For Each intM In lst明細
            Dim strCol As String = mdic明細(intM).ToLower
            ' Tables other than urtzm select literal 0 for URKEI and SORI to keep column
            ' positions. For SIIRE with amounts 2 and 4 this gives "COALESCE(SUM(t.dkei), 0), 0".
            lstSel.Add(If(strTable <> "urtzm" AndAlso (strCol = "urkei" OrElse strCol = "sori"), "0", "COALESCE(SUM(t." & strCol & "), 0)"))
        Next
        strSQL &= String.Join(", ", lstSel) & " FROM " & strTable & " t JOIN syohin s ON s.jan = t.jan WHERE 1 = 1"
        ' kubun 0 reads all rows; sitzm splits into 1 SIIRE and 2 HENPIN, and idotz into 1 IDOU
        ' and 2 CHOSEI.
        If intKubun <> 0 Then
            strSQL &= " AND t.kubun = @kubun"
            cmd.Parameters.AddWithValue("kubun", intKubun)
        End If
        '日付: 在庫の動きは基準日まで、売上は期間
        If intItem <> 51 Then
            ' Every item except 51 is cumulative up to criterion 1's lngTo, whatever its flag.
            ' CInt throws OverflowException outside the Integer range.
            strSQL &= " AND t.date <= @dateto"
            cmd.Parameters.AddWithValue("dateto", CInt(gPara基本(1).lngTo))
        ElseIf gPara基本(1).blnWhereFlag Then
            strSQL &= " AND t.date BETWEEN @datefrom AND @dateto"
            cmd.Parameters.AddWithValue("datefrom", CInt(gPara基本(1).lngFrom))
            cmd.Parameters.AddWithValue("dateto", CInt(gPara基本(1).lngTo))
        End If
        Dim dicSet As New Dictionary(Of Integer, Integer()) From {{3, If(mblnTenpoFree, mudtTENPO_SET, Nothing)},
            {6, If(mblnBumonFree, mudtBUMON_SET, Nothing)}, {7, If(mblnSiireFree, mudtSIIRE_SET, Nothing)},
            {8, If(mblnMakerFree, mudtMAKER_SET, Nothing)}, {29, If(mblnKisetuFree, mudtKISETU_SET, Nothing)}}
        For Each intK In mdic基本.Keys
            If Not gPara基本(intK).blnWhereFlag Then Continue For
            Dim strCol As String = mdic基本(intK)
            ' tanto, tokui and regi filter only urtzm and are ignored for the other tables.
            If strTable <> "urtzm" AndAlso (intK = 11 OrElse intK = 12 OrElse intK = 20) Then Continue For
            If dicSet.ContainsKey(intK) AndAlso dicSet(intK) IsNot Nothing Then
                strSQL &= " AND " & strCol & " = ANY(@set" & intK & ")"
                cmd.Parameters.AddWithValue("set" & intK, dicSet(intK))
            ElseIf intK = 26 Then
                strSQL &= " AND s.hinban BETWEEN @from26 AND @to26"
                cmd.Parameters.AddWithValue("from26", gstrHINBANFrom)
                cmd.Parameters.AddWithValue("to26", gstrHINBANTo)
            Else
                strSQL &= " AND " & strCol & " BETWEEN @from" & intK & " AND @to" & intK
                cmd.Parameters.AddWithValue("from" & intK, gPara基本(intK).lngFrom)
                cmd.Parameters.AddWithValue("to" & intK, gPara基本(intK).lngTo)
            End If
        Next
        ' With no groups the aggregates cover all matching rows in a single row.
        If strGroupBy <> "" Then strSQL &= " GROUP BY " & strGroupBy
        ' Without groups, an aggregate query returns a row of zeros even when nothing matches;
        ' HAVING drops that row, so an empty item adds none.
        Return strSQL & " HAVING COUNT(*) > 0"
    End Function

End Class
