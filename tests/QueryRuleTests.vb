''' <summary>The rules of Frm集計明細 and of the folding into gdtbMain, on db/sample.sql.</summary>
Public Class QueryRuleTests

    ''' <summary>Runs the query form with fresh parameters set by setup; the result table.</summary>
    Private Shared Function Query(ByVal setup As Action(Of Frm集計明細)) As DataTable
        ' Everything runs on the UI thread against the local sk5108 database. ShowDialog returns
        ' only once the form closes, so the query runs inside it, and the result is read from
        ' gudtOutTable_1 afterwards.
        Return UI.Run(Function()
                          Dim frm As New Frm集計明細
                          frm.gcnnMate = New Npgsql.NpgsqlConnection("Host=localhost;Port=5432;Username=postgres;Database=sk5108")
                          frm.gcnnMate.Open()
                          frm.subPara_new()
                          frm.gblnFrmDisp = True
                          frm.gPara明細(2).blnGetFlag = True
                          frm.gPara明細(3).blnGetFlag = True
                          frm.gPara明細(4).blnGetFlag = True
                          ' setup runs after the fixed flags and may override them.
                          setup(frm)
                          frm.ShowDialog()
                          frm.gcnnMate.Close()
                          Return frm.gudtOutTable_1
                      End Function)
    End Function

    Private Shared Function Sales(ByVal setup As Action(Of Frm集計明細)) As DataTable
        ' The sales period 2026/11/21 to 2026/12/20 is set before setup, so a test can turn its
        ' flag off or change its dates.
        Return Query(Sub(f)
                         f.gPara基本(1).blnWhereFlag = True
                         f.gPara基本(1).lngFrom = 20261121
                         f.gPara基本(1).lngTo = 20261220
                         f.gPara取得(51).blnGetFlag = True
                         setup(f)
                     End Sub)
    End Function

    Private Shared Function Total(ByVal dtb As DataTable, ByVal strCol As String) As Decimal
        ' An empty table sums to 0; a DBNull cell would make CDec throw.
        Return dtb.Rows.Cast(Of DataRow).Sum(Function(r) CDec(r(strCol)))
    End Function

    <Fact>
    Public Sub Period_AllRowsWithoutTheFlag_NoGroupingGivesOneRow()
        ' With no grouping the whole period folds into one row; dropping the period flag takes in
        ' rows outside it, raising the total from 39000 to 43000.
        Dim dtb = Sales(Sub(f) f.gPara基本(1).blnWhereFlag = True)
        Assert.Equal(1, dtb.Rows.Count)
        Assert.Equal({39000D, 32800D}, {CDec(dtb.Rows(0)("URIALL_UKEI")), CDec(dtb.Rows(0)("URIALL_URKEI"))})
        dtb = Sales(Sub(f) f.gPara基本(1).blnWhereFlag = False)
        Assert.Equal(43000D, CDec(dtb.Rows(0)("URIALL_UKEI")))
    End Sub

    <Fact>
    Public Sub Grouping_FollowsIntGroup_IntoGColumns()
        Dim dtb = Sales(Sub(f)
                            f.gPara基本(6).intGroup = 0
                            f.gPara基本(30).intGroup = 1
                        End Sub)
        ' Grouping columns come first, in intGroup order, followed by the value columns.
        Assert.Equal({"GBUMON", "GHINKUBN", "URIALL_DKEI", "URIALL_UKEI", "URIALL_URKEI"}, dtb.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(5, dtb.Rows.Count)
        ' Rows.Find with two values requires a primary key on GBUMON and GHINKUBN in that order,
        ' so this also checks that the key is set.
        Assert.Equal(15000D, CDec(dtb.Rows.Find({10, 97})("URIALL_UKEI")))
    End Sub

    <Fact>
    Public Sub Criteria_RangeSetEmptySetTextAndSalesOnlyColumns()
        Assert.Equal(13000D, Total(Sales(Sub(f)
                                             f.gPara基本(3).blnWhereFlag = True
                                             f.gPara基本(3).lngFrom = 2
                                             f.gPara基本(3).lngTo = 3
                                         End Sub), "URIALL_UKEI"))
        ' The store pick set {2} narrows the rows further than the range 2 to 3 did, 7000 against
        ' 13000.
        Assert.Equal(7000D, Total(Sales(Sub(f)
                                            f.gPara基本(3).blnWhereFlag = True
                                            f.mblnTenpoFree = True
                                            f.mudtTENPO_SET = {2}
                                        End Sub), "URIALL_UKEI"))
        ' An empty pick set matches no rows at all, not every row.
        Assert.Equal(0, Sales(Sub(f)
                                  f.gPara基本(29).blnWhereFlag = True
                                  f.mblnKisetuFree = True
                                  f.mudtKISETU_SET = {}
                              End Sub).Rows.Count)
        ' The item number range compares as text, so "B" to "C-999" takes in codes starting with B
        ' as well as C codes up to C-999.
        Assert.Equal(10000D, Total(Sales(Sub(f)
                                             f.gPara基本(26).blnWhereFlag = True
                                             f.gstrHINBANFrom = "B"
                                             f.gstrHINBANTo = "C-999"
                                         End Sub), "URIALL_UKEI"))
        'staff 2 narrows the sales; the opening stock has no staff column and keeps all its rows
        Dim dtb = Query(Sub(f)
                            f.gPara基本(1).lngTo = 20261215
                            f.gPara基本(11).blnWhereFlag = True
                            f.gPara基本(11).lngFrom = 2
                            f.gPara基本(11).lngTo = 2
                            f.gPara取得(1).blnGetFlag = True
                            f.gPara取得(11).blnGetFlag = True
                        End Sub)
        Assert.Equal({220000D, 11000D}, {Total(dtb, "ZAIKO_UKEI"), Total(dtb, "URIAGE_UKEI")})
    End Sub

    <Fact>
    Public Sub Stock_CutOffDate_AndTot1Signs()
        ' The period flag is off, yet the stock total still follows the 2026/12/15 cut-off date.
        Dim dtb = Query(Sub(f)
                            f.gPara基本(1).blnWhereFlag = False
                            f.gPara基本(1).lngFrom = 20261215
                            f.gPara基本(1).lngTo = 20261215
                            For Each intItem In {1, 7, 8, 9, 10, 11}
                                f.gPara取得(intItem).blnGetFlag = True
                                ' Each fetched item gets a sign for TOT1: sales are counted
                                ' negative, the rest positive.
                                f.gPara取得(intItem).intTotal41 = If(intItem = 11, -1, 1)
                            Next
                            f.gPara取得(41).blnGetFlag = True
                        End Sub)
        Assert.Equal({220000D, 30000D, 0D, -3000D, -1000D, 41000D}, {"ZAIKO", "SIIRE", "IDOU", "HENPIN", "CHOSEI", "URIAGE"}.Select(Function(p) Total(dtb, p & "_UKEI")).ToArray())
        ' Returns and adjustments already arrive negative, so 220000 + 30000 + 0 − 3000 − 1000 −
        ' 41000 gives 205000.
        Assert.Equal(220000D + 30000D - 3000D - 1000D - 41000D, Total(dtb, "TOT1_UKEI"))
        Assert.Equal({0D, -34800D}, {Total(dtb, "ZAIKO_URKEI"), Total(dtb, "TOT1_URKEI")})
    End Sub

    <Fact>
    Public Sub Cancel_LeavesTheTableEmpty()
        Dim dtb = Sales(Sub(f)
                            f.gPara基本(30).intGroup = 0
                            ' BeginInvoke defers the click until ShowDialog's loop is running, and
                            ' the form's first button must cancel it, leaving the table with no
                            ' rows.
                            AddHandler f.VisibleChanged, Sub() If f.Visible Then f.BeginInvoke(New Action(Sub() f.Controls.OfType(Of Button).First().PerformClick()))
                        End Sub)
        Assert.Equal(0, dtb.Rows.Count)
    End Sub

    <Fact>
    Public Sub Folding_Keeps97And98_Adds999_CountsEveryClassInTURKEI()
        UI.Run(Sub()
                   Dim frm As New mFrmSK5108
                   ' The folding methods are private to mFrmSK5108, so they are reached by
                   ' reflection on a new form.
                   Dim fncCall = Sub(strName As String, objArgs() As Object) GetType(mFrmSK5108).GetMethod(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, objArgs)
                   gdtbMain = New DataTable
                   gdtbTotal = New DataTable
                   fncCall("subMainDataTable_Set", {})
                   fncCall("subTotalDataTable_Set", {})
                   Dim dtb As New DataTable
                   For Each strCol In {"GHINKUBN", "GBUMON", "URIALL_DKEI", "URIALL_UKEI", "URIALL_URKEI", "URIALL_SORI"}
                       dtb.Columns.Add(strCol, GetType(Decimal))
                   Next
                   dtb.Rows.Add(97, 91, 100, 1000, 800, 300)
                   dtb.Rows.Add(98, 91, 50, 500, 500, 200)
                   dtb.Rows.Add(50, 91, 70, 700, 600, 100)
                   For Each intType In {1, 3}
                       For Each drw As DataRow In dtb.Rows
                           fncCall("SubRowDate_To_Mian", {intType, drw})
                       Next
                   Next
                   ' Class 50 gets no row of its own, while 999 sums 97 and 98: UKEI 1000+500,
                   ' URKEI 800+500, SORI 300+200, and LOSS 1500−1300.
                   Assert.Null(gdtbMain.Rows.Find({50, 91}))
                   Dim drw999 = gdtbMain.Rows.Find({999, 91})
                   ' TURKEI, 800+500+600, takes every class including 50, and row 97 carries the
                   ' same 1900.
                   Assert.Equal({1500D, 1300D, 200D, 500D, 1900D, 2}, {drw999("UKEI"), drw999("URKEI"), drw999("LOSS"), drw999("SORI"), drw999("TURKEI"), drw999("GROUP")})
                   Assert.Equal(1900D, gdtbMain.Rows.Find({97, 91})("TURKEI"))
                   Assert.Equal({800D, 1300D}, {gdtbTotal.Rows.Find(97)("URKEI"), gdtbTotal.Rows.Find(999)("URKEI")})
               End Sub)
    End Sub

End Class
