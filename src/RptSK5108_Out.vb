''' <summary>
''' Builds a grouped ActiveReports listing from the shared table gdtbMain: one detail record per
''' row, grouped by category (HINKUBN) and then by group, with a subtotal footer for each.
''' DataInitialize runs first. It fills the page-header criteria block from the print-range form and
''' the radio data, declares the unbound fields and stamps the header values. FetchData then walks
''' gdtbMain with mintI, writes formatted amounts into the fields and calls SubFetchData_Sub for the
''' ratios. Some ratios look up a category total in gdtbTotal by HINKUBN. The footer handlers parse
''' their summary boxes back to Decimal to derive group and category ratios. Detail_Format and the
''' category footer share the counter i that drives row striping.
''' </summary>
Public Class RptSK5108_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next gdtbMain row to hand to the report.
    ''' </summary>
    Private mintI As Integer = 0
    Dim Row_M As DataRow
    ''' <summary>
    ''' This is read once, when the report is constructed. gdtbMain must already hold every row
    ''' before New runs; rows added later are never fetched.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count
    ''' <summary>
    ''' Row counter for the detail stripe. Detail_Format increments it on every detail row and
    ''' GrpFHINKUBN_Format sets it back to 0. The initial value 1 given here is replaced in
    ''' DataInitialize before any row is formatted, so it never decides a colour.
    ''' </summary>
    Dim i As Integer = 1

    ''' <summary>
    ''' By the time this body runs, the field initializers have executed, including the read of
    ''' gdtbMain.Rows.Count. A gdtbMain of Nothing at construction therefore throws a
    ''' NullReferenceException here, before the layout is even loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' InitializeReport must come before any event handler runs. It assigns every section and
        ' control field from the embedded layout; until then those fields are Nothing. Assigning
        ' the WithEvents section fields is also what attaches the Handles clauses below.
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Runs once before any data is fetched. It sets the page-count mode, writes the criteria
    ''' header and declares the unbound fields.
    ''' </summary>
    Private Sub RptSK5108_Out_DataInitialize(sender As Object, e As EventArgs) Handles Me.DataInitialize
        'ページカウント小部分
        If gintIniTotalPage = 1 Then
            ' In this mode the page number and its separator are hidden and lblPage moves to 9.66.
            ' SummaryRunning.All keeps txtTotalPage running across the whole report instead of
            ' resetting.
            Me.lblPage.Left = 9660 * 0.001
            Me.txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            Me.txtPage.Visible = False
            Me.lblPagekara.Visible = False
        End If

        '検索結果一覧作成
        sub検索条件設定処理()

        ' The unbound fields are declared here, before FetchData fills them. Layout controls bind
        ' to these names.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("HDATE")
        Fields.Add("TITLE")          '処理区名

        ' The two integer keys are kept apart from the formatted HINKUBN text further down.
        ' FetchData fills both from the same column, one with the category alone and one combined
        ' with GROUP, so each stays numeric while the display fields hold strings.
        Fields.Add("HINKUBN_Key")
        Fields.Add("HGROUP_Key")
        ' HINKUBN and BUMON are stored as text produced with the "0" pattern, for example 7
        ' becomes "7". The matching _NM fields hold the names returned by the lookup functions in
        ' FetchData.
        Fields.Add("HINKUBN")       '品区分
        Fields.Add("HINKUBN_NM")    '品区分_NM
        Fields.Add("GROUP_NM")      'グループ名
        Fields.Add("BUMON")         '部門
        Fields.Add("BUMON_NM")      '部門　NM

        ' The amount fields receive strings that FetchData has already formatted with "#,##0", not
        ' numbers. For example 1234567.4 is stored as "1,234,567".
        Fields.Add("TURKEI")        '数量売上
        Fields.Add("UKEI")          '売上額計
        Fields.Add("URKEI")         '売上粗利計
        Fields.Add("DKEI")          '消費値引額計
        Fields.Add("ZUKEI")         '総仕入高
        Fields.Add("LOSS")          'LOSS
        ' LOSS_Ritu, SORI_Ritu and ROSS_Ritu are written by SubFetchData_Sub rather than by
        ' FetchData itself. Each holds either a percent string such as "12%" or an empty string.
        Fields.Add("LOSS_Ritu")     'LOSS率
        Fields.Add("SORI")          '基準損益額1計
        Fields.Add("SORI_Ritu")
        Fields.Add("ROSS_Ritu")
        ' The stripe counter starts even, so the first category begins with WhiteSmoke.
        i = 0
        ' These header values are set once. FetchData never changes them, so every record carries
        ' the same values.
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' No thousands separator is used, and at least one digit always prints, so 0 shows as "0".
        Fields("SEQ").Value = Microsoft.VisualBasic.Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is read a single time here, so every page shows the moment data initialization ran
        ' rather than the time that page printed.
        Fields("HDATE").Value = Microsoft.VisualBasic.Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Fields("TITLE").Value = gHeaderTitle

        ' This is the progress dialog maximum; FetchData reports mintI against it.
        gcntFP.mcntFPintPbar(0) = mintDitailMax


    End Sub

    ''' <summary>
    ''' ActiveReports raises FetchData once per record and keeps doing so until EOF is set True.
    ''' Each pass copies one gdtbMain row into the unbound fields and the detail ratio labels. With
    ''' 3 rows, the passes see mintI = 0, 1 and 2 and supply records, and the fourth pass sees 3
    ''' &gt; 2 and ends the data.
    ''' </summary>
    Private Sub RptSK5108_FetchData(sender As Object, eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' mintI is the next row to read. On an empty gdtbMain the first call ends the data and no
        ' detail row prints.
        If mintI > mintDitailMax - 1 Then
            ' Setting EOF to True and leaving at once means no record is supplied on this pass.
            ' mintI stays at the row count, so any later FetchData call also ends at once.
            eArgs.EOF = True
            Exit Sub
        End If

        ' CInt and CDec throw on DBNull. HINKUBN, GROUP, BUMON and every amount column must be
        ' filled in each row.
        With gdtbMain.Rows(mintI)



            '品区分
            Fields("HINKUBN_Key").Value = CInt(.Item("HINKUBN"))
            ' Category and group are combined into one key, e.g. HINKUBN 3 and GROUP 2 give 32.
            ' Keys stay distinct only while GROUP is between 0 and 9: GROUP 12 under category 3
            ' gives 42, the same as category 4 group 2.
            Fields("HGROUP_Key").Value = (CInt(.Item("HINKUBN")) * 10) + (CInt(.Item("GROUP")))

            '品区分
            Fields("HINKUBN").Value = Microsoft.VisualBasic.Format(CInt(.Item("HINKUBN")), "0")
            '品区分_NM
            Fields("HINKUBN_NM").Value = gFncHINKUBN_NM_GET((CInt(.Item("HINKUBN"))))
            ' Only GROUP 1 and 2 have names. Any other value, including 0, prints "etc".
            Select Case CInt(.Item("GROUP"))
                ' The Select uses CInt on GROUP again, so a fractional value is rounded first. For
                ' example 1.6 becomes 2 and prints ZAKKA, and 0.4 becomes 0 and prints etc.
                Case 1
                    Fields("GROUP_NM").Value = "WEAR"
                Case 2
                    Fields("GROUP_NM").Value = "ZAKKA"
                Case Else
                    Fields("GROUP_NM").Value = "etc"
            End Select

            '部門
            Fields("BUMON").Value = Microsoft.VisualBasic.Format(CInt(.Item("BUMON")), "0")
            '部門_NM
            Fields("BUMON_NM").Value = gFnc部門名称取得(CInt(.Item("BUMON")))

            '数量売上
            Fields("TURKEI").Value = Microsoft.VisualBasic.Format(CDec(.Item("TURKEI")), "#,##0")
            '売上額計
            Fields("UKEI").Value = Microsoft.VisualBasic.Format(CDec(.Item("UKEI")), "#,##0")
            '売上粗利計
            Fields("URKEI").Value = Microsoft.VisualBasic.Format(CDec(.Item("URKEI")), "#,##0")
            '消費値引額計
            Fields("DKEI").Value = Microsoft.VisualBasic.Format(CDec(.Item("DKEI")), "#,##0")
            '総仕入高
            Fields("ZUKEI").Value = Microsoft.VisualBasic.Format(CDec(.Item("ZUKEI")), "#,##0")
            'LOSS
            Fields("LOSS").Value = Microsoft.VisualBasic.Format(CDec(.Item("LOSS")), "#,##0")
            '基準損益額1計
            Fields("SORI").Value = Microsoft.VisualBasic.Format(CDec(.Item("SORI")), "#,##0")

            ' This is called before mintI advances so that it reads the same row as the fields
            ' above.
            Call SubFetchData_Sub(gdtbMain.Rows(mintI))
            '作業数を進める
            mintI += 1

            '進捗状況ダイアログ表示
            gcntFP.mcntFPintPbar(1) = mintI
            ' The dialog shows mintI against the maximum set in DataInitialize. For example, after
            ' the 25th of 100 rows mcntFPintPbar(1) is 25 and mcntFPintPbar(0) is 100. Because
            ' this runs after the increment, the last pass leaves the bar at the full count.
            gcntFP.cntsubFP_Disp(6)
            ' False means a record was supplied for this pass.
            eArgs.EOF = False
        End With
    End Sub

    ''' <summary>
    ''' Fills the detail ratios from one gdtbMain row, some into labels and some into unbound
    ''' fields. Each is blank unless both of its operands are positive.
    ''' </summary>
    Private Sub SubFetchData_Sub(ByVal Row_M As DataRow)
        '値を取得
        Dim key(0) As Object
        '売上率 = 組織部門計の売上額/部門計の売上額
        If CDec(Row_M("TURKEI")) <= 0 Or CDec(Row_M("URKEI")) <= 0 Then
            ' Every branch writes the label, so a blank result clears the value left from the
            ' previous detail row instead of letting it print again. The guard also keeps a zero
            ' TURKEI out of the divisor.
            Me.lblUritu.Text = ""
        Else
            ' The "0%" pattern multiplies by 100 and shows no decimals. For example URKEI 300 over
            ' TURKEI 1,000 gives 0.3 and prints "30%", and 0.1234 prints "12%".
            Me.lblUritu.Text = Microsoft.VisualBasic.Format(CDec(Row_M("URKEI")) / CDec(Row_M("TURKEI")), "0%")
        End If

        'Keyにより置換
        key(0) = CInt(Row_M("HINKUBN"))
        '検索実行
        Dim dr As DataRow = gdtbTotal.Rows.Find(key)

        ' Rows.Find searches on gdtbTotal's primary key, so that table must have one with exactly
        ' one column to match the one-element key. A table without a primary key makes Find throw.
        ' A category with no total row comes back as Nothing, and both share labels are blanked.
        If dr Is Nothing Then
            Me.lblUkousei.Text = ""
            Me.lblZKousei.Text = ""
        Else
            '自部門売上構成比 = 単品計売上粗利率/組織計売上率
            If CDec(dr("URKEI")) <= 0 Or CDec(Row_M("URKEI")) <= 0 Then
                Me.lblUkousei.Text = ""
            Else
                ' This is the share of the category total. URKEI 250 against a category URKEI of
                ' 1,000 prints "25%".
                Me.lblUkousei.Text = Microsoft.VisualBasic.Format(CDec(Row_M("URKEI")) / CDec(dr("URKEI")), "0%")
            End If
            '仕入額構成比=単品計総仕入高/組織計総仕入高
            If CDec(dr("ZUKEI")) <= 0 Or CDec(Row_M("ZUKEI")) <= 0 Then
                Me.lblZKousei.Text = ""
            Else
                ' This is the share of the category purchases. ZUKEI 200 against a category ZUKEI
                ' of 800 prints "25%".
                Me.lblZKousei.Text = Microsoft.VisualBasic.Format(CDec(Row_M("ZUKEI")) / CDec(dr("ZUKEI")), "0%")
            End If
        End If

        '損失額 = 単品計LOSS/単品売上額
        If CDec(Row_M("UKEI")) <= 0 Or CDec(Row_M("LOSS")) <= 0 Then
            ' A negative LOSS also prints blank rather than a negative percent. For example, LOSS
            ' -20 on UKEI 1,000 leaves the field empty, and so does LOSS 36 on UKEI 0.
            Fields("LOSS_Ritu").Value = ""
        Else
            ' This is loss over sales. LOSS 36 on UKEI 1,200 prints "3%".
            Fields("LOSS_Ritu").Value = Microsoft.VisualBasic.Format(CDec(Row_M("LOSS")) / CDec(Row_M("UKEI")), "0%")
        End If

        '基準損益率=単品計基準損益額/単品計売上粗利額
        If CDec(Row_M("URKEI")) <= 0 Or CDec(Row_M("SORI")) <= 0 Then
            ' The guard also blanks negative SORI. For example SORI -50 on URKEI 300 prints
            ' nothing, and SORI 90 on URKEI 0 prints nothing instead of dividing by zero.
            Fields("SORI_Ritu").Value = ""
        Else
            ' SORI 90 on URKEI 300 prints "30%".
            Fields("SORI_Ritu").Value = Microsoft.VisualBasic.Format(CDec(Row_M("SORI")) / CDec(Row_M("URKEI")), "0%")
        End If

        '回転数=単品総仕入高/単品売上高
        If CDec(Row_M("ZUKEI")) <= 0 Or CDec(Row_M("UKEI")) <= 0 Then
            ' Turnover is blank when either purchases or sales are zero or negative. Without this
            ' guard a ZUKEI of 0 would print "0.00" and a UKEI of 0 would divide by zero.
            Me.lblkaiten.Text = ""
        Else
            ' This prints two decimals, not a percent. ZUKEI 600, UKEI 1,200 and gintDateSA 30
            ' give 15.00. A gintDateSA of 0 prints 0.00 rather than blank.
            Me.lblkaiten.Text = Microsoft.VisualBasic.Format((CDec(Row_M("ZUKEI")) / CDec(Row_M("UKEI"))) * gintDateSA, "0.00")
        End If

        ' The guard checks URKEI as the divisor and LOSS as the numerator. For example URKEI 0
        ' with LOSS 36 prints blank, and URKEI 300 with LOSS -10 also prints blank.
        If CDec(Row_M("URKEI")) <= 0 Or CDec(Row_M("LOSS")) <= 0 Then
            Fields("ROSS_Ritu").Value = ""

        Else
            ' This is the same loss as LOSS_Ritu but measured over gross profit. LOSS 36 on URKEI
            ' 300 prints "12%".
            Fields("ROSS_Ritu").Value = Microsoft.VisualBasic.Format(CDec(Row_M("LOSS")) / CDec(Row_M("URKEI")), "0%")

        End If
    End Sub

    ''' <summary>
    ''' The backslash splits the bookmark into a category level and an item level.
    ''' </summary>
    Private Sub Detail_Format(sender As Object, e As EventArgs) Handles Detail.Format
        'Bookmark設定
        Detail.AddBookmark("品番区分：" + Me.lblHinkubn.Text + "(" + Me.lblHinkubn_NM.Text + ")\ｱｲﾃﾑ :" + Me.lblBumon.Text + "(" + Me.lblBumon_nm.Text + ")")
        '明細行の背景色を交互に設定
        If i Mod 2 = 0 Then
            ' The parity of i decides the colour. Because the category footer sets i to 0, the
            ' first, third and fifth rows of each category see i = 0, 2 and 4 and get WhiteSmoke,
            ' while the second and fourth see 1 and 3 and get White.
            Detail.BackColor = Color.WhiteSmoke
            '明細行を白に
        Else
            ' The increment after this If runs for both colours, so the colour flips on every
            ' detail row. Moving the increment into one branch would stop the alternation.
            Detail.BackColor = Color.White

        End If
        'レコード数アップ
        i = i + 1
    End Sub

    ''' <summary>
    ''' Derives the group subtotal ratios from this footer's summary boxes, with the same
    ''' blank-unless-positive rule as the detail rows.
    ''' </summary>
    Private Sub GroFGroup_Format(sender As Object, e As EventArgs) Handles GroFGroup.Format

        '売上額
        Dim datGTURKEI As Decimal
        '純売上額
        Dim datGUKEI As Decimal
        '売上粗利額
        Dim datGURKEI As Decimal
        '総仕入額
        Dim datGZUKEI As Decimal
        'Loss
        Dim datGLoss As Decimal
        '基準損益額
        Dim datGSORI As Decimal


        ' GKey must have as many elements as gdtbTotal's primary key has columns. It has one here,
        ' filled below from the category label's text.
        Dim GKey(0) As Object

        '数量
        datGTURKEI = CDec(txtGTURKEI.Text)
        '売上
        datGUKEI = CDec(txtGUKEI.Text)
        '売上利益
        datGURKEI = CDec(txtGURKEI.Text)
        '仕入高
        datGZUKEI = CDec(txtGZUKEI.Text)
        'LOSS
        datGLoss = CDec(txtGLoss.Text)

        ' Each summary box's Text is converted with CDec, so it must read as a number in the
        ' current culture. A formatted "1,234" gives 1234. Text that is empty or not numeric
        ' throws InvalidCastException before any label is set.
        datGSORI = CDec(txtGSORI.Text)

        ' Labels keep their text from the previous group footer. Every ratio is blanked first and
        ' filled only when its guard passes; the empty Then branches below rely on this.
        lblGUritu.Text = ""
        lblGUkousei.Text = ""
        lblGZkousei.Text = ""
        lblGLoss_ritu.Text = ""
        lblGSori_ritu.Text = ""
        lblGkaiten.Text = ""

        '売上率



        '数量売上がある場合は計算する
        If datGTURKEI > 0 And datGURKEI > 0 Then

            ' For example a group with TURKEI 2,000 and URKEI 500 gives 0.25 and prints "25%". If
            ' either is zero or negative, the label keeps the blank from the reset.
            lblGUritu.Text = Microsoft.VisualBasic.Format(datGURKEI / datGTURKEI, "0%")

        End If

        '自部門売上構成比
        '仕入額構成比

        GKey(0) = CInt(lblHinkubn.Text)
        '検索実行
        Dim Row_All As DataRow = gdtbTotal.Rows.Find(GKey)

        ' The lookup key is whatever lblHinkubn shows when this footer formats, converted with
        ' CInt. Empty or non-numeric text throws. When no total row matches, both share labels are
        ' set blank again, which matches their state after the reset.
        If Row_All Is Nothing Then
            lblGUkousei.Text = ""
            lblGZkousei.Text = ""
        Else
            '売上高構成比 = 部門計売上額/組織計売上額
            If CDec(Row_All("URKEI")) <= 0 Or datGURKEI <= 0 Then
            Else
                ' This is the group's share of its category total. For example, group URKEI 400
                ' against category URKEI 1,600 gives 0.25 and prints "25%".
                lblGUkousei.Text = Microsoft.VisualBasic.Format(datGURKEI / CDec(Row_All("URKEI")), "0%")
            End If
            '仕入額構成比 = 部門計総仕入高/組織計総仕入高
            If CDec(Row_All("ZUKEI")) <= 0 Or datGZUKEI <= 0 Then
            Else
                ' For example, group ZUKEI 300 against category ZUKEI 1,200 prints "25%". A zero
                ' or negative category ZUKEI skips the division and leaves the label blank.
                lblGZkousei.Text = Microsoft.VisualBasic.Format(datGZUKEI / CDec(Row_All("ZUKEI")), "0%")
            End If

        End If

        '損失額
        If datGUKEI > 0 And datGLoss > 0 Then
            ' For example, group LOSS 60 on UKEI 2,000 gives 0.03 and prints "3%".
            lblGLoss_ritu.Text = Microsoft.VisualBasic.Format(datGLoss / datGUKEI, "0%")

        End If

        '基準損益額
        If datGURKEI > 0 And datGSORI > 0 Then
            ' For example, group SORI 120 on URKEI 400 gives 0.3 and prints "30%".
            lblGSori_ritu.Text = Microsoft.VisualBasic.Format(datGSORI / datGURKEI, "0%")

        End If
        '回転数=仕入額(絶対)/売上額
        If datGZUKEI > 0 And datGUKEI > 0 Then
            ' The division runs before the multiplication. For example, ZUKEI 900 over UKEI 1,800
            ' is 0.5, and with gintDateSA 31 that gives 15.5, printed "15.50".
            lblGkaiten.Text = Microsoft.VisualBasic.Format(datGZUKEI / datGUKEI * gintDateSA, "0.00")
        End If


        'ロス率=LOSS/売上粗利額
        If datGURKEI > 0 And datGLoss > 0 Then
            ' For example, group LOSS 60 on URKEI 400 gives 0.15 and prints "15%".
            Me.lblGRoss_Ritu.Text = Microsoft.VisualBasic.Format(datGLoss / datGURKEI, "0%")
        Else
            ' lblGRoss_Ritu is not in the reset list above, so this Else is the only place that
            ' clears a value left from the previous group footer.
            Me.lblGRoss_Ritu.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' The category footer computes the same ratios as the group footer but prints no composition
    ''' shares.
    ''' </summary>
    Private Sub GrpFHINKUBN_Format(sender As Object, e As EventArgs) Handles GrpFHINKUBN.Format
        '売上額
        Dim datTTURKEI As Decimal
        '売上額
        Dim datTUKEI As Decimal
        '売上粗利額
        Dim datTURKEI As Decimal
        '総仕入高
        Dim datTZUKEI As Decimal
        ' These hold the category footer's summary boxes after CDec parsing. The same text rules
        ' as in the group footer apply: an empty or non-numeric box throws.
        Dim datTLoss As Decimal
        Dim datTSORI As Decimal

        '売上
        '売上利益
        datTTURKEI = CDec(txtTTURKEI.Text)
        datTUKEI = CDec(txtTUKEI.Text)
        ' datTURKEI is read from txtTURKEI, the category URKEI box, even though the name looks
        ' like TURKEI. datTTURKEI holds the TURKEI box. The ratios below divide by datTURKEI
        ' wherever URKEI is the divisor.
        datTURKEI = CDec(txtTURKEI.Text)
        '仕入高
        datTZUKEI = CDec(txtTZUKEI.Text)
        'LOSS
        datTLoss = CDec(txtTLOSS.Text)

        ' The six values are all read before any label changes, so a parse failure leaves this
        ' footer's labels as they were.
        datTSORI = CDec(txtTSORI.Text)

        ' Labels are reset for the same reason as in the group footer. lblTRoss_Ritu is cleared in
        ' its own Else instead.
        lblTUritu.Text = ""
        lblTLOSS_Ritu.Text = ""
        lblTSORI_Ritu.Text = ""
        lblTKaiten.Text = ""

        '売上率
        '数量売上がある場合は計算する
        If datTTURKEI > 0 And datTURKEI > 0 Then
            ' For example, category TURKEI 5,000 and URKEI 1,500 give 0.3 and print "30%".
            lblTUritu.Text = Microsoft.VisualBasic.Format(datTURKEI / datTTURKEI, "0%")
        End If
        '損失額
        If datTUKEI > 0 And datTLoss > 0 Then
            ' For example, category LOSS 90 on UKEI 3,000 gives 0.03 and prints "3%".
            lblTLOSS_Ritu.Text = Microsoft.VisualBasic.Format(datTLoss / datTUKEI, "0%")
        End If

        '基準損益額
        If datTURKEI > 0 And datTSORI > 0 Then
            ' For example, category SORI 300 on URKEI 1,500 gives 0.2 and prints "20%".
            lblTSORI_Ritu.Text = Microsoft.VisualBasic.Format(datTSORI / datTURKEI, "0%")
        End If
        '回転数=仕入額(絶対)/売上額
        If datTZUKEI > 0 And datTUKEI > 0 Then
            ' For example, ZUKEI 1,000 over UKEI 4,000 is 0.25, and with gintDateSA 30 that gives
            ' 7.5, printed "7.50". A zero gintDateSA prints "0.00".
            lblTKaiten.Text = Microsoft.VisualBasic.Format(datTZUKEI / datTUKEI * gintDateSA, "0.00")
        End If

        If datTURKEI > 0 And datTLoss > 0 Then
            ' For example, category LOSS 90 on URKEI 1,500 gives 0.06 and prints "6%".
            lblTRoss_Ritu.Text = Microsoft.VisualBasic.Format(datTLoss / datTURKEI, "0%")
        Else
            lblTRoss_Ritu.Text = ""
        End If

        ' The stripe counter restarts so that each category's first detail row is WhiteSmoke.
        i = 0
    End Sub

#Region " ActiveReport Designer generated code "

    'ActiveReport のデザイナ生成されたコード
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    ''' <summary>
    ''' WithEvents lets the Handles clauses attach to these sections. Each is Nothing until
    ''' InitializeReport assigns it from the loaded layout, and that assignment is what connects the
    ''' Format handlers of Detail and the two group footers.
    ''' </summary>
    Private WithEvents GrpHINKUBN As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHGroup As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroFGroup As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GrpFHINKUBN As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private lblPGID As DataDynamics.ActiveReports.Label
    Private lblVER As DataDynamics.ActiveReports.Label
    Private lblSEQ As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVER As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private lblPagekara As DataDynamics.ActiveReports.Label
    Private lblPage As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1kara As DataDynamics.ActiveReports.Label
    Private lbl2kara As DataDynamics.ActiveReports.Label
    Private lbl4kara As DataDynamics.ActiveReports.Label
    Private lbl3kara As DataDynamics.ActiveReports.Label
    Private lbl1from As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5kara As DataDynamics.ActiveReports.Label
    Private lbl6kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7kara As DataDynamics.ActiveReports.Label
    Private lbl8kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10kara As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl9kara As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblH05 As DataDynamics.ActiveReports.Label
    Private lblH06 As DataDynamics.ActiveReports.Label
    Private lblH08 As DataDynamics.ActiveReports.Label
    Private lblH09 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH07 As DataDynamics.ActiveReports.Label
    Private lblH04 As DataDynamics.ActiveReports.Label
    Private lblH03 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblHinkubn and lblHinkubn_NM are in the category header. Detail_Format reads both for the
    ''' bookmark text, and GroFGroup_Format reads lblHinkubn as the gdtbTotal key, so renaming or
    ''' moving them affects both handlers.
    ''' </summary>
    Private lblHinkubn As DataDynamics.ActiveReports.Label
    Private lblHinkubn_NM As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblBumon and lblBumon_nm are detail controls read by Detail_Format to build the item level
    ''' of each bookmark.
    ''' </summary>
    Private lblBumon As DataDynamics.ActiveReports.Label
    Private lblBumon_nm As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' SubFetchData_Sub writes these four detail labels directly on every fetched row, in contrast
    ''' to the ratio values it stores in Fields.
    ''' </summary>
    Private lblkaiten As DataDynamics.ActiveReports.Label
    Private lblZKousei As DataDynamics.ActiveReports.Label
    Private lblUkousei As DataDynamics.ActiveReports.Label
    Private lblUritu As DataDynamics.ActiveReports.Label
    Private lblTURKEI As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    Private lblGName As DataDynamics.ActiveReports.Label
    Private Line3 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' These are the group footer's summary boxes. GroFGroup_Format reads their Text back into
    ''' Decimal, so their output format must stay parseable by CDec.
    ''' </summary>
    Private txtGUKEI As DataDynamics.ActiveReports.TextBox
    Private txtGURKEI As DataDynamics.ActiveReports.TextBox
    Private txtGDKEI As DataDynamics.ActiveReports.TextBox
    Private txtGZUKEI As DataDynamics.ActiveReports.TextBox
    Private txtGLoss As DataDynamics.ActiveReports.TextBox
    Private txtGSORI As DataDynamics.ActiveReports.TextBox
    Private lblGLoss_ritu As DataDynamics.ActiveReports.Label
    Private lblGSori_ritu As DataDynamics.ActiveReports.Label
    Private lblGkaiten As DataDynamics.ActiveReports.Label
    Private lblGUritu As DataDynamics.ActiveReports.Label
    Private txtGTURKEI As DataDynamics.ActiveReports.TextBox
    Private lblGUkousei As DataDynamics.ActiveReports.Label
    Private lblGZkousei As DataDynamics.ActiveReports.Label
    Private lblGRoss_Ritu As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private Line2 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' These are the category footer's summary boxes. GrpFHINKUBN_Format parses their Text in the
    ''' same way as the group footer does.
    ''' </summary>
    Private txtTUKEI As DataDynamics.ActiveReports.TextBox
    Private txtTURKEI As DataDynamics.ActiveReports.TextBox
    Private txtZDKEI As DataDynamics.ActiveReports.TextBox
    Private txtTZUKEI As DataDynamics.ActiveReports.TextBox
    Private txtTLOSS As DataDynamics.ActiveReports.TextBox
    Private txtTSORI As DataDynamics.ActiveReports.TextBox
    Private lblTLOSS_Ritu As DataDynamics.ActiveReports.Label
    Private lblTSORI_Ritu As DataDynamics.ActiveReports.Label
    Private lblTKaiten As DataDynamics.ActiveReports.Label
    Private lblTUritu As DataDynamics.ActiveReports.Label
    Private txtTTURKEI As DataDynamics.ActiveReports.TextBox
    Private lblTRoss_Ritu As DataDynamics.ActiveReports.Label
    'メモ: 以下のプロシージャは ActiveReport デザイナで必要です。
    'ActiveReports デザイナを使用して変更する事が出来ます。
    'コード エディタを使って変更しないでください。
    Public Sub InitializeReport()
        ' Controls below are taken by position within each section of the embedded layout. Adding,
        ' removing or reordering controls in the rpx shifts every later index, so a cast fails or
        ' the wrong control is bound.
        Me.LoadLayout(Me.GetType, "SK5108.RptSK5108_Out.rpx")
        ' Sections are fetched by their names in the layout, so those names must match exactly.
        ' Each cast must also match the section's real type: a group header cast to GroupFooter
        ' throws InvalidCastException.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHINKUBN = CType(Me.Sections("GrpHINKUBN"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHGroup = CType(Me.Sections("GrpHGroup"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroFGroup = CType(Me.Sections("GroFGroup"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFHINKUBN = CType(Me.Sections("GrpFHINKUBN"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' The fields TextBox, Label and Line reuse the type names. Me.TextBox here is the page
        ' header control at index 0, not the TextBox type.
        Me.TextBox = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblPGID = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblVER = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblSEQ = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVER = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.lblPagekara = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblPage = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.PageHeader.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.PageHeader.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl1kara = CType(Me.PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl2kara = CType(Me.PageHeader.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl4kara = CType(Me.PageHeader.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl3kara = CType(Me.PageHeader.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl1from = CType(Me.PageHeader.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.PageHeader.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.PageHeader.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.PageHeader.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.PageHeader.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.PageHeader.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.PageHeader.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.PageHeader.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl5kara = CType(Me.PageHeader.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl6kara = CType(Me.PageHeader.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.PageHeader.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.PageHeader.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.PageHeader.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.PageHeader.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.PageHeader.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.PageHeader.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl7kara = CType(Me.PageHeader.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl8kara = CType(Me.PageHeader.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.PageHeader.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.PageHeader.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.PageHeader.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.PageHeader.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.PageHeader.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.PageHeader.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl10kara = CType(Me.PageHeader.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.PageHeader.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.PageHeader.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.PageHeader.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.PageHeader.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl9kara = CType(Me.PageHeader.Controls(51), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.PageHeader.Controls(52), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.PageHeader.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.PageHeader.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(Me.PageHeader.Controls(55), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.PageHeader.Controls(56), DataDynamics.ActiveReports.Line)
        Me.lblH01 = CType(Me.PageHeader.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lblH02 = CType(Me.PageHeader.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblH05 = CType(Me.PageHeader.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblH06 = CType(Me.PageHeader.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblH08 = CType(Me.PageHeader.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblH09 = CType(Me.PageHeader.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.PageHeader.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.PageHeader.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.PageHeader.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.PageHeader.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.PageHeader.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(Me.PageHeader.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblH07 = CType(Me.PageHeader.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblH04 = CType(Me.PageHeader.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lblH03 = CType(Me.PageHeader.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.PageHeader.Controls(72), DataDynamics.ActiveReports.Label)
        ' The category header gives only these two controls to fields. lblHinkubn at index 0 is
        ' the one the footer uses as its lookup key.
        Me.lblHinkubn = CType(Me.GrpHINKUBN.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblHinkubn_NM = CType(Me.GrpHINKUBN.Controls(1), DataDynamics.ActiveReports.Label)
        ' Detail indexes 10 to 13 must remain the four ratio labels that SubFetchData_Sub writes.
        ' A shifted index would put a ratio into a different label.
        Me.lblBumon = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblBumon_nm = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.Label5 = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.Label7 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblkaiten = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblZKousei = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblUkousei = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblUritu = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblTURKEI = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.Label9 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        ' In the group footer the text boxes and labels interleave. txtGTURKEI sits at index 12,
        ' after the labels at 8 to 11, so the order here follows the layout rather than the order
        ' in which the handler reads them.
        Me.lblGName = CType(Me.GroFGroup.Controls(0), DataDynamics.ActiveReports.Label)
        Me.Line3 = CType(Me.GroFGroup.Controls(1), DataDynamics.ActiveReports.Line)
        Me.txtGUKEI = CType(Me.GroFGroup.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtGURKEI = CType(Me.GroFGroup.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtGDKEI = CType(Me.GroFGroup.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtGZUKEI = CType(Me.GroFGroup.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtGLoss = CType(Me.GroFGroup.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtGSORI = CType(Me.GroFGroup.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.lblGLoss_ritu = CType(Me.GroFGroup.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblGSori_ritu = CType(Me.GroFGroup.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblGkaiten = CType(Me.GroFGroup.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblGUritu = CType(Me.GroFGroup.Controls(11), DataDynamics.ActiveReports.Label)
        Me.txtGTURKEI = CType(Me.GroFGroup.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.lblGUkousei = CType(Me.GroFGroup.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblGZkousei = CType(Me.GroFGroup.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblGRoss_Ritu = CType(Me.GroFGroup.Controls(15), DataDynamics.ActiveReports.Label)
        ' The category footer mirrors the group footer's order up to index 13, but it has no
        ' composition-share labels. That is why it has two fewer controls than the group footer.
        Me.Label = CType(Me.GrpFHINKUBN.Controls(0), DataDynamics.ActiveReports.Label)
        Me.Line2 = CType(Me.GrpFHINKUBN.Controls(1), DataDynamics.ActiveReports.Line)
        Me.txtTUKEI = CType(Me.GrpFHINKUBN.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTURKEI = CType(Me.GrpFHINKUBN.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtZDKEI = CType(Me.GrpFHINKUBN.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTZUKEI = CType(Me.GrpFHINKUBN.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTLOSS = CType(Me.GrpFHINKUBN.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTSORI = CType(Me.GrpFHINKUBN.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.lblTLOSS_Ritu = CType(Me.GrpFHINKUBN.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblTSORI_Ritu = CType(Me.GrpFHINKUBN.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblTKaiten = CType(Me.GrpFHINKUBN.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblTUritu = CType(Me.GrpFHINKUBN.Controls(11), DataDynamics.ActiveReports.Label)
        Me.txtTTURKEI = CType(Me.GrpFHINKUBN.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.lblTRoss_Ritu = CType(Me.GrpFHINKUBN.Controls(13), DataDynamics.ActiveReports.Label)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the criteria block of the page header: the range rows in POSY order, the three radio
    ''' choices and the column headings.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim dtbTitle As New DataTable
        Dim RowCnt As Integer
        Dim strSORT As String
        ' No direction is given after POSY, so the DataView sorts ascending.
        strSORT = " POSY "
        ' The columns and their defaults must exist before any row is stored, because Sub検索条件格納
        ' writes to them by name.
        Call subdtbTilet_New_Set(dtbTitle)

        'dtbTitleへデータ格納
        'RowCntに格納数 = 処理対象項目数(画面)
        RowCnt = -1
        ' RowCnt starts at -1 and comes back as the index of the last row added. With three
        ' criteria stored it is 2; with none it stays -1, so the loop in Sub検索条件設定 runs zero
        ' times.
        Call Sub検索条件格納(dtbTitle, RowCnt)

        Dim dtvMain As DataView
        Dim dtbMain2 As DataTable

        ' Sorting the view does not reorder dtbTitle.Rows. Rows are copied in view order into an
        ' empty clone so that Rows(i) follows POSY order.
        dtvMain = dtbTitle.DefaultView
        ' Clone copies the columns and their default values but no rows, giving an empty table
        ' with the same shape to receive the sorted rows.
        dtbMain2 = dtbTitle.Clone
        dtvMain.Sort = strSORT

        Dim objRow As DataRowView
        For Each objRow In dtvMain
            ' ImportRow copies each row's values in the view's order. For example, rows added with
            ' POSY 30, 10 and 20 end up as Rows(0), Rows(1) and Rows(2) holding 10, 20 and 30.
            dtbMain2.ImportRow(objRow.Row)
        Next

        ' The original rows are cleared and the sorted copy takes its place.
        dtbTitle.Clear()
        dtbTitle = dtbMain2
        ' RowCnt is still the last row index, since sorting and copying keep the row count
        ' unchanged.
        Call Sub検索条件設定(dtbTitle, RowCnt)
        dtbTitle = Nothing

        ' index addresses gudtラジオボックス項目Data directly, so that array must reach index 3. The three
        ' entries are processed in the order 2, 1, 3.
        Dim index As Integer = 2
        ' Radio-box entry 2 feeds lbl11, entry 1 feeds lbl12 and entry 3 feeds lbl13. Types 1 to 8
        ' pick mstrchkNm1 to mstrchkNm8. Any other type leaves the label visible with the text
        ' from the layout.
        If gudtラジオボックス項目Data(index).mintFlag = 1 Then

            ' The label is only made visible here. When mintFlag is not 1, lbl11 keeps the
            ' visibility and text from the layout.
            Me.lbl11.Visible = True

            ' For example, gintRbn2_Type 3 prints mstrGbxNm, then two spaces, then mstrchkNm3 of
            ' entry 2.
            Select Case gintRbn2_Type
                Case 1      '品区分
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm1
                Case 2      'カラー
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm2
                Case 3      '部門
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm3
                Case 4      '仕入先
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm4
                Case 5      '得意先
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm5
                Case 6      '委託
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm6
                Case 7      'レジ
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm7
                Case 8      'レポート専用
                    Me.lbl11.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm8

            End Select

        End If

        index = 1
        ' Entry 1 follows the same rule as entry 2 but writes lbl12 and is chosen by
        ' gintRbn1_Type.
        If gudtラジオボックス項目Data(index).mintFlag = 1 Then

            Me.lbl12.Visible = True

            ' For example, gintRbn1_Type 1 prints entry 1's mstrGbxNm, two spaces and mstrchkNm1.
            Select Case gintRbn1_Type
                Case 1      '品区分
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm1
                Case 2      'カラー
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm2
                Case 3      '部門
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm3
                Case 4      '仕入先
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm4
                Case 5      '得意先
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm5
                Case 6      '委託
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm6
                Case 7      'レジ
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm7
                Case 8      'レポート専用
                    Me.lbl12.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm8

            End Select

        End If

        index = 3
        ' Entry 3 writes lbl13 and is chosen by gintRbn3_Type. The pattern is the same as for the
        ' other two entries.
        If gudtラジオボックス項目Data(index).mintFlag = 1 Then

            Me.lbl13.Visible = True

            Select Case gintRbn3_Type
                Case 1      '品区分
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm1
                Case 2      'カラー
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm2
                Case 3      '部門
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm3
                Case 4      '仕入先
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm4
                Case 5      '得意先
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm5
                Case 6      '委託
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm6
                Case 7      'レジ
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm7
                Case 8      'レポート専用
                    Me.lbl13.Text = gudtラジオボックス項目Data(index).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(index).mstrchkNm8


            End Select

        End If

        '見出し設定
        index = 1

        ' Header names are offset by two: lblH01 takes mstrHeaderNm3, on through lblH16 taking
        ' mstrHeaderNm18.
        Me.lblH01.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm3
        Me.lblH02.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm4
        Me.lblH03.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm5
        Me.lblH04.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm6
        Me.lblH05.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm7
        Me.lblH06.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm8
        Me.lblH07.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm9
        Me.lblH08.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm10
        Me.lblH09.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm11
        Me.lblH10.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm12
        Me.lblH11.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm13
        Me.lblH12.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm14
        Me.lblH13.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm15
        Me.lblH14.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm16
        Me.lblH15.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm17
        ' All sixteen column headings come from entry 1 of gudt帳票ヘッダー項目Data. Entries 1 and 2 of
        ' that entry are never read here.
        Me.lblH16.Text = gudt帳票ヘッダー項目Data(index).mstrHeaderNm18

    End Sub

    '''----------------------------------------------------------------------
    ''' <klass>検索結果出力処理</klass>
    ''' <method>subdtbTilet_New_Set</method>
    ''' <overview>
    ''' <para>検索結果がテーブルレイアウトに出力します</para>
    ''' </overview>
    ''' <remark>
    ''' </remark>
    '''----------------------------------------------------------------------
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)

        ' Clear removes rows only. Columns.Add throws if the columns already exist, so this must
        ' run once per table.
        dtbtitle.Clear()
        'dtbTitleのカラム設定
        dtbtitle.Columns.Add("NAME", GetType(String))
        ' POSY is Integer, so the later sort is numeric: 9 comes before 10, which a String column
        ' would put the other way round.
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        dtbtitle.Columns.Add("To", GetType(String))
        ' Sub検索条件設定 compares CInt of this column with 1 to decide whether the separator and the To
        ' label appear.
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))    '0表示なし　1表示あり

        'カラムの初期値設定
        dtbtitle.Columns("NAME").DefaultValue = ""
        ' These defaults keep TOFLAG at 0 and To at "" for rows where Sub検索条件格納 does not set them,
        ' such as a fixed store or a date without a To box. CInt(TOFLAG) in Sub検索条件設定 therefore
        ' never meets DBNull.
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    '''----------------------------------------------------------------------
    ''' <klass>検索結果出力処理</klass>
    ''' <method>Sub検索条件格納</method>
    ''' <overview>
    ''' <para>検索結果がテーブルレイアウトに出力します</para>
    ''' </overview>
    ''' <remark>
    ''' </remark>
    '''----------------------------------------------------------------------
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim drowTitle As DataRow
        ' This local i hides the class-level stripe counter, so the loop here does not change the
        ' value that Detail_Format uses.
        Dim i As Integer

        ' Criteria 1 to 23 index gudt項目Data directly, so that array must reach index 23. Each
        ' added row bumps intJ, keeping it at the last row index.
        For i = 1 To 23
            ' Inside the With block, .gudt項目Data refers to the range form's item array, while the
            ' form's text boxes are still named in full through gFrmプリント範囲.
            With gFrmプリント範囲
                Select Case i
                    Case 1      '店舗
                        ' The store row appears when it is chosen or when the store is fixed
                        ' (gintIni処理店舗 not 99999). With a fixed store only From is printed,
                        ' because TO and TOFLAG keep their defaults.
                        If .gudt項目Data(i).mintFlag = 1 Or Not gintIni処理店舗 = 99999 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            ' Replace removes every asterisk from the item name, so "*店舗" is
                            ' printed as "店舗".
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                ' The column is created as "To"; "TO" still finds it because
                                ' column lookup falls back to a case-insensitive match when no
                                ' exact match exists.
                                drowTitle.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                                drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                        ' This check does not depend on the one above. A fixed store whose flag is
                        ' 10 satisfies both, which adds two store rows with the same POSY: one
                        ' with the From text and one with 自由選択.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = "自由選択"
                            drowTitle.Item("TO") = ""
                            drowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 2      '年月
                        ' Year-month is listed whenever its label is visible on the range form,
                        ' regardless of the item flag.
                        If gFrmプリント範囲.lbl年月.Visible Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt年月From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt年月To.Text
                            ' Here TOFLAG is copied from mintToTxtFlag, so the To label appears
                            ' only when that flag is 1, even though TO is always filled.
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 3      '日付
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The date To is printed only when the To box is shown; otherwise
                            ' TOFLAG stays 0.
                            If gFrmプリント範囲.txt日付To.Visible Then
                                drowTitle.Item("TO") = gFrmプリント範囲.txt日付To.Text
                                drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 4      '部類
                        ' For 部類 and the other criteria without a second check, a flag other than
                        ' 1 adds no row. Only store, 部門付き, 仕入先, メーカー and 季節 also add a 自由選択 row
                        ' for flags 10 and 11.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt大分類To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 5      '中分類
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt分類To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 6      '部門付き
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt部門To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                        ' Flags 10 and 11 print "自由選択" instead of a range, with no To.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = "自由選択"
                            drowTitle.Item("TO") = ""
                            drowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 7      '仕入先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                        ' Same free-selection row as for 部門付き, added independently of the flag-1
                        ' row above.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = "自由選択"
                            drowTitle.Item("TO") = ""
                            drowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 8      'メーカー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                        ' This is the same pair of independent checks as for 仕入先. A single flag
                        ' value can satisfy at most one of the two, so メーカー adds at most one row.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = "自由選択"
                            drowTitle.Item("TO") = ""
                            drowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 9      '商品
                        ' Cases 9 to 18 share one pattern. Flag 1 adds a row with From, To and
                        ' TOFLAG taken from the matching pair of form text boxes, and any other
                        ' flag adds nothing.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt商品To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 10     '得意先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt得意先To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 11     '担当者
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt担当者To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 12     'クラス分類
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 13     '委託
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt委託To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 14     'レポート
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 15     'レジ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txtレジTo.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 16     '品番
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt品番to.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 17     'カラー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 18     'サイズ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 19     '季節
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt季節To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                        ' Same free-selection row as for 部門付き.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = "自由選択"
                            drowTitle.Item("TO") = ""
                            drowTitle.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 20 '年月日
                        ' Cases 20 to 23 read four separate date ranges from the form, each
                        ' controlled by its own item flag at the index of its case.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt年月日To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 21 '年月日２
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt年月日２To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 22 '年月日３
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt年月日３To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                    Case 23 '年月日４
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drowTitle = dtbTitle.NewRow
                            drowTitle.Item("POSY") = .gudt項目Data(i).mintPosY
                            drowTitle.Item("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drowTitle.Item("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            drowTitle.Item("TO") = gFrmプリント範囲.txt年月日４To.Text
                            drowTitle.Item("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            ' Every row added in this method first raises intJ by one, so on
                            ' return intJ equals the row count minus one.
                            dtbTitle.Rows.Add(drowTitle)
                        End If
                End Select
            End With
        Next
    End Sub
    '''----------------------------------------------------------------------
    ''' <klass>検索結果出力処理</klass>
    ''' <method>Sub検索条件設定</method>
    ''' <overview>
    ''' <para>検索結果がテーブルレイアウトに出力します</para>
    ''' </overview>
    ''' <remark>
    ''' </remark>
    '''----------------------------------------------------------------------
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        ' Slots are filled by position in the POSY-sorted table, not by criterion type. The Case
        ' labels only name the usual occupant. If no store row exists, the year-month row lands in
        ' slot 0 and shows in lbl1. Rows past the tenth get no slot.
        Dim i As Integer = 0
        Dim drowTitle As DataRow

        ' intmax is the last row index, so every stored row up to the tenth is placed.
        For i = 0 To intmax
            ' intmax comes from Sub検索条件格納 and is the row count minus one, so Rows(i) stays within
            ' range for every i the loop visits.
            drowTitle = dtbTitle.Rows(i)

            Select Case i
                Case 0 '店舗
                    ' TOFLAG 1 shows the separator and the To label; otherwise only the name and
                    ' From appear. Labels are only ever made visible here, so unused slots keep
                    ' the visibility set in the layout.
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        ' For example, a row in slot 0 with TOFLAG 1 shows lbl1, lbl1from,
                        ' lbl1kara and lbl1To. With TOFLAG 0 only lbl1 and lbl1from appear, and
                        ' lbl1To keeps its layout text.
                        Me.lbl1kara.Visible = True
                        Me.lbl1To.Visible = True
                        ' Item returns Object, and assigning it to Text relies on implicit
                        ' conversion. NAME, FROM and To are String columns with "" defaults, so a
                        ' value that was never set still arrives as an empty string.
                        Me.lbl1To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl1.Visible = True
                    Me.lbl1from.Visible = True
                    Me.lbl1.Text = drowTitle.Item("NAME")
                    Me.lbl1from.Text = drowTitle.Item("FROM")
                ' Slots 1 to 9 repeat slot 0's pattern, each with its own numbered name, From,
                ' kara and To labels, lbl2 up to lbl10.
                Case 1 '年月
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl2kara.Visible = True
                        Me.lbl2To.Visible = True
                        Me.lbl2To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl2.Visible = True
                    Me.lbl2From.Visible = True
                    Me.lbl2.Text = drowTitle.Item("NAME")
                    Me.lbl2From.Text = drowTitle.Item("FROM")
                Case 2 '日付
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl3kara.Visible = True
                        Me.lbl3To.Visible = True
                        Me.lbl3To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl3.Visible = True
                    Me.lbl3From.Visible = True
                    Me.lbl3.Text = drowTitle.Item("NAME")
                    Me.lbl3From.Text = drowTitle.Item("FROM")
                Case 3 '部類
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl4kara.Visible = True
                        Me.lbl4To.Visible = True
                        Me.lbl4To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl4.Visible = True
                    Me.lbl4From.Visible = True
                    Me.lbl4.Text = drowTitle.Item("NAME")
                    Me.lbl4From.Text = drowTitle.Item("FROM")
                Case 4 '中分類
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl5kara.Visible = True
                        Me.lbl5To.Visible = True
                        Me.lbl5To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl5.Visible = True
                    Me.lbl5From.Visible = True
                    Me.lbl5.Text = drowTitle.Item("NAME")
                    Me.lbl5From.Text = drowTitle.Item("FROM")
                Case 5 '部門付き
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl6kara.Visible = True
                        Me.lbl6To.Visible = True
                        Me.lbl6To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl6.Visible = True
                    Me.lbl6From.Visible = True
                    Me.lbl6.Text = drowTitle.Item("NAME")
                    Me.lbl6From.Text = drowTitle.Item("FROM")
                Case 6 '仕入先
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl7kara.Visible = True
                        Me.lbl7To.Visible = True
                        Me.lbl7To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl7.Visible = True
                    Me.lbl7From.Visible = True
                    Me.lbl7.Text = drowTitle.Item("NAME")
                    Me.lbl7From.Text = drowTitle.Item("FROM")
                Case 7 'メーカー
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl8kara.Visible = True
                        Me.lbl8To.Visible = True
                        Me.lbl8To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl8.Visible = True
                    Me.lbl8From.Visible = True
                    Me.lbl8.Text = drowTitle.Item("NAME")
                    Me.lbl8From.Text = drowTitle.Item("FROM")
                Case 8   '商品
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl9kara.Visible = True
                        Me.lbl9To.Visible = True
                        Me.lbl9To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl9.Visible = True
                    Me.lbl9From.Visible = True
                    Me.lbl9.Text = drowTitle.Item("NAME")
                    Me.lbl9From.Text = drowTitle.Item("FROM")
                ' Slot 9 is the last one handled. A tenth sorted criterion is placed here, and any
                ' rows after it pass through the Select without effect.
                Case 9 '得意先
                    If CInt(drowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl10kara.Visible = True
                        Me.lbl10To.Visible = True
                        Me.lbl10To.Text = drowTitle.Item("TO")
                    End If
                    Me.lbl10.Visible = True
                    Me.lbl10From.Visible = True
                    Me.lbl10.Text = drowTitle.Item("NAME")
                    Me.lbl10From.Text = drowTitle.Item("FROM")
            End Select
        Next
    End Sub

End Class
