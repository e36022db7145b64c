' Drives a sales-and-stock summary report screen. Load opens or reuses the shared database
' connection, copies the settings into globals, reads the screen definition XML and builds two
' in-memory tables. Shown configures the shared range-entry form gFrmプリント範囲 and shows it modally;
' from then on its events call back into this class. Preview, print, PDF and CSV each validate the
' entries and turn them into filter parameters for gFrm集計明細. That form is shown twice, for sales
' and then for stock, and its rows are folded into gdtbMain (keyed by category and department)
' with per-category totals in gdtbTotal. The sorted gdtbMain then goes to mFrmRptPrint with
' gintPrintType set, or is written as CSV lines with derived ratios, so the definition arrays and
' both tables must be filled in that order before any output.
Imports System.Math
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Public Class mFrmSK5108

    'Form定義部（Program Level)

    'DB
    Private mblnDBOpen As Boolean

    '画面定義体(Xml) 
    Private mstr画面定義_File As String = "\INI\SK5108_ｱｳﾄﾚｯﾄ売上推移表.xml"
    ''' <summary>
    ''' Full path built at read time. It is also the file subXML_NoFile creates when none exists.
    ''' </summary>
    Private mstrXml画面定義_File As String                                      'Xml File Name(Path +Name)

    ''' <summary>
    ''' Code page used both to read and to write the definition file, so Japanese text in a file
    ''' saved in another encoding is not read as written.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Raw definition. Each member holds one comma-separated line whose field 0 is a placeholder,
    ''' and subXml_to_項目Data splits these lines into the global item arrays. Shown reads the printer
    ''' member again.
    ''' </summary>
    Public mXml画面定義 As XmlData
    ''' <summary>
    ''' Maps XmlData's public fields to XML elements, both for reading the file and for writing the
    ''' default file.
    ''' </summary>
    Private serializer As New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Row count of gdtbMain after a fetch. Zero makes Fncデータ取得実行 show message 15 and return False.
    ''' </summary>
    Private mdecRec_Cnt As Decimal
    Private mdecRec_Cnt_M As Decimal
    Private mdecRec_Cnt_T As Decimal
    Private mTxtBox As NnsTextBox.NnsTextBox

    Private mintTag As Integer
    Private mstrCommand As String

    ''' <summary>
    ''' Last focus code passed to gFrmプリント範囲_Got. A repeat of the same code is ignored, so leaving
    ''' and re-entering one field triggers nothing.
    ''' </summary>
    Private mintBakGot_e As Integer

    ''' <summary>
    ''' Each flag is set once the department, maker or season free-selection list has been opened
    ''' from gFrmプリント範囲_Got. Nothing in this class clears them, so each list opens automatically at
    ''' most once per run.
    ''' </summary>
    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    ''' <summary>
    ''' Serialized shape of the definition file. An item line has 18 fields after the placeholder:
    ''' name, flag, key, position, index, tab stop, home, order, note, to-text flag, range, byte
    ''' length, copy flag and two memos. A check or radio line has 38 fields: six for the group box,
    ''' then eight blocks of flag, x, y and caption. A header line carries 30 captions.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' Writes the operator number, operator level and last CSV folder back into the shared settings
    ''' before psb共通終了 runs. It then closes the connection only when Load opened it, and drops the
    ''' references to every shared helper and sub-form. Format(glngIni担当者, "00000") turns 123 into
    ''' "00123".
    ''' </summary>
    Private Sub mFrmSK5108_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '終了処理
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()

        ' mblnDBOpen is True only when Load found the connection closed and opened it itself, so a
        ' connection supplied from elsewhere stays open.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If

        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjSName = Nothing
        gobjHinban = Nothing
        gobjKikak = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' Initialises in a fixed order: common start, database, handing the shared connection and
    ''' gobjCommDB to every helper, settings, command line, screen definition, system master, date
    ''' manager, then the two tables. If the common start or the database open fails, a message is
    ''' shown and End stops the whole process.
    ''' </summary>
    Private Sub mFrmSK5108_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The version string and application path are stored in gobjCommDB before pfc共通開始 is
        ' called.
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通開始処理
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
            End
        End If

        'DB接続
        If mcnnMate.State = ConnectionState.Closed Then
            ' pfcDBOpen opens the connection held by gobjCommDB. This form's mcnnMate is then
            ' pointed at that connection so both refer to one object.
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            ' An already open mcnnMate is handed to gobjCommDB and reused. mblnDBOpen stays False,
            ' so FormClosed leaves it open.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every helper and sub-form receives the same connection and gobjCommDB. These assignments
        ' must precede any lookup through them, such as fncシステム_get below.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjKikak.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjKikak.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        'システム日付取得
        gobjCommDB.pfcGetSysdate()
        ' The start date and time taken from the database clock are replaced by the local clock
        ' further down.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期設定値取得
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintInt複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)
        gintIniTotalPage = CInt(gobjCommDB.Xml初期設定.XmlTotalPage)
        ' Whatever the setting holds, the page total for this report ends as 1. The conversion on
        ' the line above still runs first.
        gintIniTotalPage = 1

        'コマンドライン取得
        mstrCommand = Command()

        '画面定義読込み
        subXml_画面定義_Read()
        ' An unreadable definition has closed the form and released the shared objects.
        If Me.IsDisposed Then Exit Sub

        'システムマスタ取得
        gobjSystm.subシステム_Clear_All()
        ' The system master is looked up by company number. Its fiscal-year start and closing day
        ' go to the date manager together with the week start day, and the date ranges computed
        ' later in Disp_New_Go and Fncデータ取得実行 depend on them.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' Replaces the database-derived start with this machine's clock, for example 20120315 and
        ' 143005. Disp_New_Go builds the default dates from this value.
        gintSTART_Date = CInt(Format(Now, "yyyyMMdd"))
        gintSTART_Time = CInt(Format(Now, "HHmmss"))

        ' Both tables get their columns and primary keys here, before any fetch can fill them.
        subMainDataTable_Set()
        subTotalDataTable_Set()

    End Sub

    ''' <summary>
    ''' Configures the range-entry form and shows it modally. Everything the user does afterwards
    ''' arrives through the handlers attached here, and when that dialog closes this form closes
    ''' too.
    ''' </summary>
    Private Sub FrmSK5108_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Dim intI As Integer

        ' Load has closed the form after an unreadable definition; Mono still raises Shown.
        If Me.IsDisposed Then Exit Sub

        With gFrmプリント範囲

            ' Each event of the range-entry form is routed to a handler in this class. The form
            ' passes a code as e, such as a field number or a function key slot.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' ReDim allocates a fresh array, but the assignment that follows replaces it with the
            ' array object the global holds. Both forms therefore share one set of definition
            ' data.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' The title is memo 1 of item 0, which is field 17 of the title line. The window
            ' caption drops full-width and half-width spaces, so a spaced title appears joined
            ' after the program ID.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            'ヘッダー設定
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" shows 0 as "0" and 123 as "123", without the zero padding the operator
            ' number gets further down.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' A printer named in the definition is shown in header slot 11. An empty value leaves
            ' that slot as mcntHP_Init set it.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            'ファンクションキー設定
            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True

            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = False
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = False
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            ' Slots 13 and 17 reuse the F1 and F5 labels with a trailing space for the operator
            ' and settings buttons. gFrmプリント範囲_Out handles code 17 as the settings screen.
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the initial enable flag of slots 1 to 24 into Fkey. The nine explicit
            ' settings below then override some of them: they enable 3, 13 and 17 although their
            ' FUNC flags start False, and disable 12.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next

            .CntFP.cntsubFP_Disp(1)
            .mblnChk_Cancel = False

            ' The operator number is redisplayed padded to five digits, so 123 shows as 00123.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            subCommand_処理()

            ' Keeps gFrmプリント範囲_Got inactive until Disp_New_Go has filled in the default values.
            gbln表示完了 = False

            ' Blocks until the range-entry form closes. Me.Close then ends this form, which runs
            ' the cleanup in FormClosed.
            .ShowDialog()
            Me.Close()

        End With

    End Sub

    ''' <summary>
    ''' Sets gint処理タイプ from the first comma field of the command line. Val reads only leading
    ''' digits, so "2" gives 2 and "x" gives 0. With no arguments the field is empty, which also
    ''' gives 0.
    ''' </summary>
    Private Sub subCommand_処理()

        If gudtCommandData(1).mstrConnand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrConnand))
        End If

    End Sub

    ''' <summary>
    ''' Loads the definition from the file beside the executable, or writes a default file when none
    ''' exists, then splits it into the item arrays. For an existing file, any read, parse or
    ''' conversion failure shows message 90 and closes the form.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        Dim sr As StreamReader

        ' Only the existing-file path runs its parsing inside the Try. The built-in default
        ' strings are parsed outside it.
        If File.Exists(mstrXml画面定義_File) Then
            sr = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                ' The reader is closed before the strings are parsed, so the file is released even
                ' if a later conversion fails. The catch closes it again, and a second Close on a
                ' StreamReader has no further effect.
                sr.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                sr.Close()
                Me.Close()
            End Try
        Else
            subXML_NoFile()
            subXml_to_項目Data()
        End If

    End Sub

    Private Sub subXML_NoFile()

        '画面定義ファイルなし　初期値作成
        mXml画面定義.Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,              ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,アウトレット売上推移表                                     ,                  ,"
        ' A typical item line. After the placeholder come the label, flag 10, key 3, position
        ' 220,120, index 1, tab stop 1, home 3, order 1, note flag 0, note text, to-text flag 1,
        ' range 0 to 99999, 5 bytes, copy flag 1, then the guidance memo. Flag 10 makes
        ' sub集計明細_共通項目作成 use the store free-selection list.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:      ,0010,003,0220,0120,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:        ,0000,000,0220,0280,0000,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,売上対象期間*:    ,0000,001,0220,0332,0000,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000007,00000000,売上対象期間を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:        ,0000,004,0220,0234,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:            ,0000,005,0220,0286,0000,0001,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:            ,0000,006,0220,0336,0000,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:        ,0000,007,0220,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*:    ,0000,008,0220,0386,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:            ,0000,010,0220,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:        ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:      　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:      　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託:        　   ,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,順位:         ,0000,015,0220,0286,0000,0001,0999,00001,0000,レポート　            ,000000000,0000000000000,0000000000999,0000000003,00000001,順位を設定してください。　                      　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号:         ,0000,020,0220,0430,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' The product-number range is text: its From field is blank and its To field is a run of
        ' 'z'. sub各項目定義変換処理 keeps both as strings for item 16 instead of converting them to
        ' numbers.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　   　　　,0000,021,0220,0436,0000,0001,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*:      　,0000,021,0220,0286,0000,0001,0999,00001,0000,カラー　　            ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*:    　　,0000,021,0220,0486,0000,0001,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　   ,0010,021,0220,0172,0002,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000009999,0000000004,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,仕入対象期間*:  ,0000,001,0220,0228,0003,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,在庫基準日*:  ,0001,001,0220,0300,0005,0001,0900,00000,0002,年月日                ,000000000,0000000000000,0000099999999,0000000010,00000000,在庫基準日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,売上対象期間*:,0001,001,0220,0330,0006,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,店頭投入日*　 ,0001,001,0220,0224,0004,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        ' Check and radio lines give the flag, group caption, location and size, then eight blocks
        ' of enabled flag, x, y and caption. Only the captions are trimmed when parsed.
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,対象期間　　,220,370,590,062,1,152,024,月単位  　,1,388,024,週単位  　,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,発注対象　  ,220,440,590,062,1,152,024,投入予定日,1,388,024,製品上がり,0,040,120,月　次  ,0,040,160,４半期  ,0,040,200,年　次  ,0,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,0,040,055,売上額  ,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' Header line A supplies the CSV captions that fncCSV_Write_Title picks. Lines B to D are
        ' empty but still need 30 fields after the placeholder, or the header parser runs out of
        ' fields.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ﾙｰﾃｨﾝｸﾞ,名称,ｱｲﾃﾑ,名称,店舗合計,店売率,売上上代,実売上,構成比,売上下代,在庫上代,構成比,ロス額,オフ率,粗利額,粗利率,在庫回転,ロス率,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        ' Creates or overwrites the file. An exception here reaches Load, because this path lies
        ' outside the Try in subXml_画面定義_Read.
        Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()

    End Sub

    ''' <summary>
    ''' Splits each definition line on commas and passes the array to the parser for its slot. The
    ''' slots are items 0 to 23, check groups 1 and 2, radio groups 1 to 3 and header rows 1 to 4,
    ''' followed by the printer name and the command-line fields. These slot numbers are the indexes
    ''' the rest of the class uses: item 1 is the store, item 6 the department, item 16 the product
    ''' number.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        ' The title line's home field, 999 in the default, overwrites this value on the next call.
        gudt項目Data(0).mintHome = 14

        Dim strData() As String = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 6)
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, 8)
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 10)
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, 12)
        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, 15)
        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, 16)
        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, 17)
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, 18)
        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, 19)
        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, 20)
        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, 21)
        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, 22)
        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' An empty command line splits into a single empty element, so only gudtCommandData(1) is
        ' set, to an empty string.
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Fills check group intI from fields 1 to 38. A line with fewer fields raises IndexOutOfRange,
    ''' and a non-numeric position raises InvalidCast. CBool accepts "0" and "1", so "1" enables a
    ''' box.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim
        End With

    End Sub

    ''' <summary>
    ''' Uses the same field layout as the check groups but fills the radio group slot.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim
            .mblnchkNm7Flag = CBool(strData(31))
            .mintchkNm7_X = CInt(strData(32))
            .mintchkNm7_Y = CInt(strData(33))
            .mstrchkNm7 = strData(34).Trim
            .mblnchkNm8Flag = CBool(strData(35))
            .mintchkNm8_X = CInt(strData(36))
            .mintchkNm8_Y = CInt(strData(37))
            .mstrchkNm8 = strData(38).Trim
        End With

    End Sub

    ''' <summary>
    ''' Maps fields 1 to 18 of an item line onto gudt項目Data(intI). The to-text flag is kept only
    ''' when the item flag is exactly 1; any other flag, such as 10, forces it to 0.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If
            '品番は文字列
            If intI = 16 Then
                ' Item 16 is the product number: its From value stays untrimmed and its To value
                ' is trimmed, because that range is compared as text. Every other item needs
                ' digits here, so "0000000099999" becomes 99999.
                .mstrInitFrom = strData(13)
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = CLng(strData(13))
                .mlngInitTo = CLng(strData(14))
            End If
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With

    End Sub

    ''' <summary>
    ''' Copies up to five comma fields of the command line into gudtCommandData(1) to (5). Field n
    ''' goes to slot n+1, and any further fields are ignored.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Copies captions 1 to 30 of one header line without trimming. A line with fewer than 31
    ''' fields raises IndexOutOfRange.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub

    ''' <summary>
    ''' Runs the sales query through gFrm集計明細 and folds its rows into gdtbMain and gdtbTotal. It
    ''' returns False only when the user cancels; an empty result returns True and leaves the tables
    ''' unchanged.
    ''' </summary>
    Private Function Fnc売上データ_Get() As Boolean

        Dim p_blnReturn As Boolean = True

        With gFrm集計明細

            ' subPara_new runs before any parameter is set here. The stock fetch calls it again
            ' before setting its own parameters.
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 1
            .gblnFrmDisp = True

            sub集計明細_共通項目作成()

            ' The shared store, department, supplier and other filters were applied just above by
            ' sub集計明細_共通項目作成, so sales and stock use the same filters. The hint is optimizer hint
            ' text naming an index and is passed on unchanged.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "

            ' Grouping switches: parameter 30 off and parameter 6 on, the same pair the stock
            ' fetch sets.
            .gPara基本(30).intGroup = 0
            .gPara基本(6).intGroup = 1

            '売上対象期間
            .gPara基本(1).blnWhereFlag = True
            ' The sales period text "2012/03/01" becomes 20120301. Blank or malformed text makes
            ' CLng throw.
            .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日３From.Text, "/", ""))
            .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日３To.Text, "/", ""))

            .gPara取得(51).blnGetFlag = True

            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(7).blnGetFlag = True

            .ShowDialog()

            ' gblnCancel separates a user cancel from an empty result. Only a cancel stops the
            ' chain in Fncデータ取得実行.
            If Not .gblnCancel Then
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    ' Type 1 makes SubdtbData_To_dtbMain walk the rows twice: once for the
                    ' category figures, then once for the all-category sales column TURKEI.
                    SubdtbData_To_dtbMain(1)
                End If
            Else
                p_blnReturn = False
            End If

        End With

        Return p_blnReturn

    End Function

    ''' <summary>
    ''' Runs the stock query the same way as the sales fetch. Its rows are folded with type 2, which
    ''' adds only ZDKEI, ZUKEI and the category ZUKEI total.
    ''' </summary>
    Private Function Fnc在庫データ_Get() As Boolean

        Dim p_blnReturn As Boolean = True

        With gFrm集計明細

            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 1
            .gblnFrmDisp = True

            ' Here the hints are set before sub集計明細_共通項目作成 runs, one each for parameters 4, 6 and
            ' 8.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "

            sub集計明細_共通項目作成()

            .gPara基本(30).intGroup = 0
            .gPara基本(6).intGroup = 1

            '在庫基準日
            .gPara基本(1).blnWhereFlag = False
            ' The stock base date is not used as a WHERE range (its flag is False), but From and
            ' To both carry it, for example 20120315.
            .gPara基本(1).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日２From.Text, "/", ""))
            .gPara基本(1).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日２From.Text, "/", ""))

            ' Selects value groups 1, 7 to 11 and 41. Groups 1 and 7 to 10 get a Total41 value of
            ' 1, and group 11 gets -1.
            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1
            .gPara取得(7).blnGetFlag = True
            .gPara取得(7).intTotal41 = 1
            .gPara取得(8).blnGetFlag = True
            .gPara取得(8).intTotal41 = 1
            .gPara取得(9).blnGetFlag = True
            .gPara取得(9).intTotal41 = 1
            .gPara取得(10).blnGetFlag = True
            .gPara取得(10).intTotal41 = 1
            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = -1
            .gPara取得(41).blnGetFlag = True

            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

            .ShowDialog()

            If Not .gblnCancel Then
                If .gudtOutTable_1.Rows.Count <> 0 Then
                    SubdtbData_To_dtbMain(2)
                End If
            Else
                p_blnReturn = False
            End If

        End With

        Return p_blnReturn

    End Function

    ''' <summary>
    ''' Input event from the range-entry form. The Select has no cases, so no field code does
    ''' anything here.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        '入力時イベント
        Select Case e
        End Select

    End Sub
    ''' <summary>
    ''' Runs when the range-entry form is shown. It refreshes the header title and puts the focus in
    ''' the first store box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub
    ''' <summary>
    ''' Fills the default dates from gintSTART_Date and decides where focus starts. Setting gbln表示完了
    ''' lets gFrmプリント範囲_Got react from now on.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()

        gbln表示完了 = True

        With gobj日付管理

            ' Start and end are both today, so the date manager derives the surrounding period
            ' from one day. Its month start and end become the default sales period and today
            ' becomes the stock base date; 20120315 shows as 2012/03/15.
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date

            '集計開始日付取得 
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            gFrmプリント範囲.txt年月日３From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(gintSTART_Date, "0000/00/00")
            gFrmプリント範囲.txt年月日３To.Text = Format(.mintEnd月日付, "0000/00/00")

        End With

        With gFrmプリント範囲

            ' With 99999 the terminal is not tied to one store: flag 1 lets the user type a store
            ' range, and any other flag opens the store free-selection list at once. With a fixed
            ' store the store box is skipped and focus goes to the department.
            If gintIni処理店舗 = 99999 Then  '店舗コードあり

                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt部門From.Focus()
            End If

        End With
    End Sub

    ''' <summary>
    ''' Text-change event. No field codes are handled.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲

            Select Case e
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Leave event. It is skipped while mblnChk_Cancel is set, and the flag is cleared afterwards,
    ''' so one set flag suppresses only one leave. No field codes are handled.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲

            If Not .mblnChk_Cancel Then

                Select Case e


                End Select

            End If

            .mblnChk_Cancel = False

        End With

    End Sub

    ''' <summary>
    ''' Option-change events for the three radio groups and two check groups. Every case is empty;
    ''' fnc実行条件チェック reads the chosen options straight from the controls instead.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2


            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        '選択時処理

        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub


    ''' <summary>
    ''' Focus event. Once the defaults are shown, a new code of 102, 104 or 105 opens the
    ''' department, maker or season free-selection list the first time that field is entered. For
    ''' example, entering the department field gives 102, opens the list and sets mblnBumonFree_Get,
    ''' so later entries skip it.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)


        '選択時処理

        If gbln表示完了 = False Then Exit Sub

        ' Comparing with the last code stops a repeated Got for the same field from running twice.
        ' Any other code, even one not handled below, replaces the remembered value.
        If mintBakGot_e = e Then
            Exit Sub
        Else
            mintBakGot_e = e
        End If


        With gFrmプリント範囲

            Select Case e


                Case 102
                    If mblnBumonFree_Get = True Then Exit Sub
                    .Sub部門自由選択()
                    mblnBumonFree_Get = True


                Case 104
                    If mblnMakerFree_Get = True Then Exit Sub
                    .Subメーカー自由選択()
                    mblnMakerFree_Get = True

                Case 105
                    If mblnkisetFree_Get = True Then Exit Sub
                    .Sub季節自由選択()
                    mblnkisetFree_Get = True

            End Select
        End With

    End Sub
    ''' <summary>
    ''' Asks for a file name through gobjCommDB's save dialog. On status 0 it writes the head line,
    ''' the caption line and one line per gdtbMain row. Statuses 1 and 2 only show messages 21 and
    ''' 22, and any other status shows message 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        '***************************************************************
        'ＣＳＶファイル出力処理
        '***************************************************************
        Dim intStatus As Integer

        With gobjCommDB

            'デバックメッセージ
            If .FncGET_MSG(26, 26) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

            ' cntsubFP_Disp(5) redraws the footer message and cntsubFP_Disp(6) the progress bar;
            ' this class always calls them right after changing those values.
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            'パス名、ファイル名、フィルターの設定
            .mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"        'ＣＳＶファイルタイトル
            ' Setting 1 starts the dialog in the last folder used, any other value in the
            ' configured folder. The last folder is updated only after a complete write, and
            ' FormClosed saves it.
            If gintIniCSV_WRITE_Last = 1 Then   '最後のファイルオープン時のパスを採用
                .mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
            Else                                'プロパティのパスを採用
                .mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
            End If
            ' The default file name is the title without spaces, an underscore, the program ID and
            ' ".csv".
            .mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"            'ＣＳＶライトファイル名　　　　　初期値文字
            .mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"           'フィルター
            .mstrCSV_Write_Filter_Chk = ".CSV"                           'フィルターパスワード
            'ファイルダイアログ表示 
            .pfcCSV_Write_Main()

            ' The dialog result is read back from gobjCommDB rather than returned by
            ' pfcCSV_Write_Main.
            intStatus = .mintCSV_Write_Status

            If intStatus = 0 Then

                If fncCSV_Write_Head() Then         'Head部作成
                    If fncCSV_Write_Item() Then    'ItemデータCSV書込み
                        If .FncGET_MSG(27, 27) Then       'デバックメッセージ
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If

                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        gstrIniCSV_WRITE_PATHLast = .mstrCSV_Write_Path
                    End If
                End If

            ElseIf intStatus = 1 Then
                If .FncGET_MSG(21, 21) Then 'デバックメッセージ
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            ElseIf intStatus = 2 Then
                If .FncGET_MSG(22, 22) Then 'デバックメッセージ
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Else
                If .FncGET_MSG(20, 20) Then 'デバックメッセージ
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End If

        End With


    End Sub


    ''' <summary>
    ''' Writes the first CSV line, which is the title with the program ID in parentheses followed by
    ''' a line break, and then the caption line. This call passes False as the second argument;
    ''' every later line goes through FncCSV_Write with True.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim sdtWRITE As String
        With gobjCommDB

            sdtWRITE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
            '項目名称書込み
            If .pfcCSV_Write_Item(gstrPGMID, False, sdtWRITE) Then
                If fncCSV_Write_Title() Then    '見出し書込み
                    Return True
                Else
                    Return False
                End If
            Else
                If .FncGET_MSG(20, 20) Then 'デバックメッセージ
                    MsgBox(.mstrMsg_1)
                End If
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Builds the caption line from header row 1 in this order: captions 1 to 5, 7 to 13, 18, then
    ''' 14 to 17. Leaving out caption 6 and moving 18 gives 17 captions in the same order as the 17
    ''' fields of each data line.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim p_OK_NG As Boolean
        Dim strX As String = ""
        Dim cntI As Integer = 1

        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm1 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm2 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm3 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm4 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm5 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm7 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm8 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm9 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm10 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm11 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm12 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm13 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm18 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm14 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm15 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm16 & ","
        strX = strX & gudt帳票ヘッダー項目Data(cntI).mstrHeaderNm17 & ","
        p_OK_NG = FncCSV_Write(strX)
        If p_OK_NG = False Then
            Return False
        Else
            Return True
        End If


    End Function

    ''' <summary>
    ''' Writes one CSV line per row of the sorted gdtbMain and advances the progress bar for each
    ''' row. A line holds category, its name, department, its name, TURKEI, UKEI, URKEI, URKEI
    ''' share, DKEI, ZUKEI, ZUKEI share, LOSS, LOSS per URKEI, LOSS per UKEI, SORI, SORI per URKEI
    ''' and stock turnover. It stops at the first failed write and returns False.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim p_intDataMax As Integer
        Dim p_OK_NG As Boolean
        Dim p_drMain As DataRow
        Dim p_drTotal As DataRow
        Dim p_ParamData(0) As Object
        Dim p_intCnt As Integer
        Dim p_decUR_Total As Decimal
        Dim p_decUZ_Total As Decimal
        Dim p_strX As String

        With gFrmプリント範囲

            ' Count minus one, so an empty table gives -1, the loop body never runs and the
            ' function returns True.
            p_intDataMax = gdtbMain.Rows.Count - 1
            'ブレーク用
            p_intCnt = 0

            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = p_intDataMax
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = p_intCnt
            p_OK_NG = True
            For p_intCnt = 0 To p_intDataMax
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = p_intCnt
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                p_drMain = gdtbMain.Rows(p_intCnt)
                ' Shares are taken against the gdtbTotal row of the same category. A category with
                ' no total row gets totals of 0, which makes both shares print 0.
                p_ParamData(0) = CInt(p_drMain("HINKUBN"))

                ' gdtbTotal's key is HINKUBN alone, so a one-element key array finds the row.
                p_drTotal = gdtbTotal.Rows.Find(p_ParamData)

                If p_drTotal Is Nothing Then
                    p_decUR_Total = 0
                    p_decUZ_Total = 0
                Else
                    p_decUR_Total = CDec(p_drTotal("URKEI"))
                    p_decUZ_Total = CDec(p_drTotal("ZUKEI"))

                End If

                p_strX = ""
                p_strX = p_strX & (Format(CInt(p_drMain("HINKUBN")), "0")) & ","
                p_strX = p_strX & gFncHINKUBN_NM_GET(CInt(p_drMain("HINKUBN"))) & ","
                p_strX = p_strX & Format(CInt(p_drMain("BUMON")), "0") & ","
                p_strX = p_strX & gFnc部門名称取得(CInt(p_drMain("BUMON"))) & ","
                p_strX = p_strX & Format(CDec(p_drMain("TURKEI")), "0") & ","
                p_strX = p_strX & Format(CDec(p_drMain("UKEI")), "0") & ","
                ' A share prints 0 when the total is 0 or negative or the row value is negative.
                ' Otherwise URKEI 2500 in a category total of 10000 gives 25. The "0" format
                ' rounds to a whole number.
                p_strX = p_strX & Format(CDec(p_drMain("URKEI")), "0") & ","

                '売上構成比
                If p_decUR_Total <= 0 Or CDec(p_drMain("URKEI")) < 0 Then
                    p_strX = p_strX & ("0") & ","
                Else
                    p_strX = p_strX & Format(CDec(p_drMain("URKEI")) / p_decUR_Total * 100, "0") & ","
                End If

                p_strX = p_strX & Format(CDec(p_drMain("DKEI")), "0") & ","
                p_strX = p_strX & Format(CDec(p_drMain("ZUKEI")), "0") & ","
                '在庫構成比
                If p_decUZ_Total <= 0 Or CDec(p_drMain("ZUKEI")) < 0 Then
                    p_strX = p_strX & ("0") & ","
                Else
                    p_strX = p_strX & Format(CDec(p_drMain("ZUKEI")) / p_decUZ_Total * 100, "0") & ","
                End If
                ' LOSS is accumulated as UKEI minus URKEI in subMain_Update. A zero or negative
                ' loss or base prints 0; otherwise LOSS 300 on URKEI 9000 gives 3, and the same
                ' test applies to the UKEI-based ratio and to SORI per URKEI.
                p_strX = p_strX & Format(CDec(p_drMain("LOSS")), "0") & ","

                '###MOD START 20120301  LOSS / URKEI 合計が０か又はＬＯＳＳが０以下の場合には０とする
                If CDec(p_drMain("URKEI")) <= 0 Or CDec(p_drMain("LOSS")) <= 0 Then
                    p_strX = p_strX & ("0") & ","
                Else
                    p_strX = p_strX & Format(CDec(p_drMain("LOSS")) / CDec(p_drMain("URKEI")) * 100, "0") & ","
                End If
                '###MOD END 
                '###MOD START 20120301  LOSS / UKEI 合計が０か又はＬＯＳＳが０以下の場合には０とする
                If CDec(p_drMain("UKEI")) <= 0 Or CDec(p_drMain("LOSS")) <= 0 Then
                    p_strX = p_strX & ("0") & ","
                Else
                    p_strX = p_strX & Format(CDec(p_drMain("LOSS")) / CDec(p_drMain("UKEI")) * 100, "0") & ","
                End If
                '###MOD END 
                p_strX = p_strX & Format(CDec(p_drMain("SORI")), "0") & ","
                '###MOD START 20120301  SORI / URKEI 合計が０か又は粗利額が０以下の場合には０とする
                If CDec(p_drMain("URKEI")) <= 0 Or CDec(p_drMain("SORI")) <= 0 Then
                    p_strX = p_strX & ("0") & ","
                Else
                    p_strX = p_strX & Format(CDec(p_drMain("SORI")) / CDec(p_drMain("URKEI")) * 100, "0") & ","
                End If
                '###MOD END 

                '在庫回転（ZUKEI / UKEI × 通算日数）
                If CDec(p_drMain("ZUKEI")) <= 0 Or CDec(p_drMain("UKEI")) <= 0 Then
                    p_strX = p_strX & ("0") & ","
                Else
                    ' Turnover is ZUKEI divided by UKEI times gintDateSA, the period length set in
                    ' Fncデータ取得実行. ZUKEI 300000, UKEI 100000 and 31 days give 93.00. This is the
                    ' last field, so no comma follows it.
                    p_strX = p_strX & Format(CDec(p_drMain("ZUKEI")) / CDec(p_drMain("UKEI")) * (gintDateSA), "0.00")
                End If


                p_OK_NG = FncCSV_Write(p_strX)
                If p_OK_NG = False Then
                    Return False
                End If

            Next

        End With

        Return p_OK_NG

    End Function

    ''' <summary>
    ''' Appends one line through gobjCommDB. On failure it shows message 20 and returns False, which
    ''' stops fncCSV_Write_Item or the caption write.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        Dim p_OK_NG As Boolean

        With gobjCommDB

            p_OK_NG = .pfcCSV_Write_Item(gstrPGMID, True, strData)

            If p_OK_NG = True Then
            Else

                'データファイル書込みエラーならば、
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
                Return False

            End If

            Return True

        End With


    End Function


    ''' <summary>
    ''' Dispatches the rows of gFrm集計明細's first output table. Sales (type 1) are walked twice, first
    ''' as type 1 for the category figures and then as type 3 for TURKEI. Stock (type 2) is walked
    ''' once.
    ''' </summary>
    Private Sub SubdtbData_To_dtbMain(ByVal intType As Integer)

        Dim intI As Integer
        Dim intDataMax As Integer

        With gFrm集計明細

            Select Case intType
                Case 1

                    '１回目　売上
                    intDataMax = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intDataMax - 1
                        Call SubRowDate_To_Mian(intType, .gudtOutTable_1.Rows(intI))
                    Next

                    '１回目　売上のTotal作成
                    intDataMax = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intDataMax - 1
                        Call SubRowDate_To_Mian(3, .gudtOutTable_1.Rows(intI))
                    Next

                Case 2
                    '２回目　在庫
                    intDataMax = .gudtOutTable_1.Rows.Count
                    For intI = 0 To intDataMax - 1
                        Call SubRowDate_To_Mian(intType, .gudtOutTable_1.Rows(intI))
                    Next

            End Select

        End With

    End Sub
    ''' <summary>
    ''' Folds one result row into gdtbMain, keyed by category and department, and gdtbTotal, keyed
    ''' by category. The key reaches the insert routines through the globals gintHINKUBN and
    ''' gintBUMON, so they must be set just before each Find and insert.
    ''' </summary>
    Private Sub SubRowDate_To_Mian(ByVal intType As Integer, ByVal dRow As DataRow)

        Dim p_drFind As DataRow
        Dim p_dataKey(1) As Object
        Dim p_dataKey2(0) As Object

        'KEY値セット
        gintHINKUBN = dRow.Item("GHINKUBN")
        gintBUMON = dRow.Item("GBUMON")

        Select Case intType
            Case 1, 2


                ' Types 1 and 2 fold only rows of category 97 or 98; all other categories are
                ' skipped. A kept row is added to its own (category, department) row and category
                ' total, then again to the (999, department) row and the 999 total, so 999 holds
                ' the sum of 97 and 98.
                Select Case gintHINKUBN

                    ' Example: a sales row with GHINKUBN 97, GBUMON 10 and URIALL_URKEI 5000 adds
                    ' 5000 to URKEI of main rows (97,10) and (999,10) and of totals 97 and 999.
                    Case 97, 98

                        '１回目　区分別
                        '次のレコード検索ＫＥＹ作成
                        p_dataKey(0) = gintHINKUBN
                        p_dataKey(1) = gintBUMON

                        'データ存在チェック
                        p_drFind = gdtbMain.Rows.Find(p_dataKey)

                        '該当キーなし
                        If p_drFind Is Nothing Then

                            '新規インサート
                            Call subMain_Insert(intType, p_drFind, dRow)

                            '該当キーあり
                        Else

                            '存在レコード更新
                            Call subMain_Update(intType, p_drFind, dRow)

                        End If

                        '１回目　区分別のTotal作成
                        '次のレコード検索ＫＥＹ作成
                        p_dataKey2(0) = gintHINKUBN

                        'データ存在チェック
                        p_drFind = gdtbTotal.Rows.Find(p_dataKey2)

                        '該当キーなし
                        If p_drFind Is Nothing Then

                            '新規インサート
                            Call subTotal_Insert(intType, p_drFind, dRow)

                            '該当キーあり
                        Else

                            '存在レコード更新
                            Call subTotal_Update(intType, p_drFind, dRow)

                        End If

                        '１回目　区分９９９（計用１）
                        gintHINKUBN = 999

                        '次のレコード検索ＫＥＹ作成
                        p_dataKey(0) = gintHINKUBN
                        p_dataKey(1) = gintBUMON

                        'データ存在チェック
                        p_drFind = gdtbMain.Rows.Find(p_dataKey)

                        '該当キーなし
                        If p_drFind Is Nothing Then

                            '新規インサート
                            Call subMain_Insert(intType, p_drFind, dRow)

                            '該当キーあり
                        Else

                            '存在レコード更新
                            Call subMain_Update(intType, p_drFind, dRow)

                        End If

                        '１回目　区分９９９（計用１）のTotal作成
                        '次のレコード検索ＫＥＹ作成
                        p_dataKey2(0) = gintHINKUBN

                        'データ存在チェック
                        p_drFind = gdtbTotal.Rows.Find(p_dataKey2)

                        '該当キーなし
                        If p_drFind Is Nothing Then

                            '新規インサート
                            Call subTotal_Insert(intType, p_drFind, dRow)

                            '該当キーあり
                        Else

                            '存在レコード更新
                            Call subTotal_Update(intType, p_drFind, dRow)

                        End If


                End Select


            ' Type 3 ignores the row's own category. Every sales row of any category adds its
            ' URIALL_URKEI to TURKEI of main rows (98, dept), (97, dept) and (999, dept). A
            ' category-5 row of 4000 in department 10 therefore raises all three by 4000, so
            ' TURKEI is the department's sales over all categories, repeated in each of these
            ' rows.
            Case 3

                'KEY値セット
                gintHINKUBN = dRow.Item("GHINKUBN")
                gintBUMON = dRow.Item("GBUMON")

                '１回目　区分９８（計用２）
                gintHINKUBN = 98

                '次のレコード検索ＫＥＹ作成
                p_dataKey(0) = gintHINKUBN
                p_dataKey(1) = gintBUMON

                'データ存在チェック
                p_drFind = gdtbMain.Rows.Find(p_dataKey)

                '該当キーなし
                If p_drFind Is Nothing Then

                    '新規インサート
                    Call subMain1_Insert(intType, p_drFind, dRow)

                    '該当キーあり
                Else

                    '存在レコード更新
                    Call subMain1_Update(intType, p_drFind, dRow)

                End If

                '１回目　区分９７（計用３）
                gintHINKUBN = 97

                '次のレコード検索ＫＥＹ作成
                p_dataKey(0) = gintHINKUBN
                p_dataKey(1) = gintBUMON

                'データ存在チェック
                p_drFind = gdtbMain.Rows.Find(p_dataKey)

                '該当キーなし
                If p_drFind Is Nothing Then

                    '新規インサート
                    Call subMain1_Insert(intType, p_drFind, dRow)

                    '該当キーあり
                Else

                    '存在レコード更新
                    Call subMain1_Update(intType, p_drFind, dRow)

                End If
                '１回目　区分９９９（計用４）
                gintHINKUBN = 999

                '次のレコード検索ＫＥＹ作成
                p_dataKey(0) = gintHINKUBN
                p_dataKey(1) = gintBUMON

                'データ存在チェック
                p_drFind = gdtbMain.Rows.Find(p_dataKey)

                '該当キーなし
                If p_drFind Is Nothing Then

                    '新規インサート
                    Call subMain1_Insert(intType, p_drFind, dRow)

                    '該当キーあり
                Else

                    '存在レコード更新
                    Call subMain1_Update(intType, p_drFind, dRow)

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Creates a main row for the current gintHINKUBN and gintBUMON, assigns its department group,
    ''' adds the row's figures through subMain_Update and then appends it. NewRow fills the decimal
    ''' columns with their default 0, so the additions start from zero.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)

        '次のレコード作成
        RowFind = gdtbMain.NewRow

        RowFind("HINKUBN") = gintHINKUBN
        RowFind("BUMON") = gintBUMON

        ' The department group is the middle sort key. Departments 10 to 80 in steps of 10, plus
        ' 85 and 87, give 1; 90 to 95 and 97 give 2; anything else gives 3. Department 96 is
        ' therefore group 3 and sorts after 97.
        Select Case gintBUMON
            Case 10, 20, 30, 40, 50, 60, 70, 80, 85, 87
                gintGROUP = 1
            Case 90, 91, 92, 93, 94, 95, 97
                gintGROUP = 2
            Case Else
                gintGROUP = 3
        End Select

        RowFind("GROUP") = gintGROUP

        Call subMain_Update(intType, RowFind, dRow)

        '１レコード追加
        gdtbMain.Rows.Add(RowFind)

    End Sub
    ''' <summary>
    ''' Adds one result row to a main row. Type 1 adds the sales columns, and LOSS grows by UKEI
    ''' minus URKEI, so UKEI 12000 and URKEI 9000 add 3000. Type 2 adds only the stock columns. Any
    ''' other type, including 3, changes nothing.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)

        Select Case intType
            Case 1
                RowFind("DKEI") = CDec(RowFind("DKEI")) + CDec(dRow.Item("URIALL_DKEI"))
                RowFind("UKEI") = CDec(RowFind("UKEI")) + CDec(dRow.Item("URIALL_UKEI"))
                RowFind("URKEI") = CDec(RowFind("URKEI")) + CDec(dRow.Item("URIALL_URKEI"))
                RowFind("LOSS") = CDec(RowFind("LOSS")) + CDec(dRow.Item("URIALL_UKEI")) - CDec(dRow.Item("URIALL_URKEI"))
                RowFind("SORI") = CDec(RowFind("SORI")) + CDec(dRow.Item("URIALL_SORI"))
            Case 2
                RowFind("ZDKEI") = CDec(RowFind("ZDKEI")) + CDec(dRow.Item("TOT1_DKEI"))
                RowFind("ZUKEI") = CDec(RowFind("ZUKEI")) + CDec(dRow.Item("TOT1_UKEI"))
        End Select

    End Sub

    ''' <summary>
    ''' Same as subMain_Insert, but fills the new row through subMain1_Update. A row first created
    ''' by the type 3 pass holds only TURKEI unless the stock pass later adds to the same key.
    ''' </summary>
    Private Sub subMain1_Insert(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)


        '次のレコード作成
        RowFind = gdtbMain.NewRow

        RowFind("HINKUBN") = gintHINKUBN
        RowFind("BUMON") = gintBUMON

        Select Case gintBUMON
            Case 10, 20, 30, 40, 50, 60, 70, 80, 85, 87
                gintGROUP = 1
            Case 90, 91, 92, 93, 94, 95, 97
                gintGROUP = 2
            Case Else
                gintGROUP = 3
        End Select

        RowFind("GROUP") = gintGROUP

        Call subMain1_Update(intType, RowFind, dRow)

        '１レコード追加
        gdtbMain.Rows.Add(RowFind)

    End Sub
    ''' <summary>
    ''' Only type 3 has an effect here: it adds the sales URIALL_URKEI to TURKEI.
    ''' </summary>
    Private Sub subMain1_Update(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)


        Select intType
            Case 3
                RowFind("TURKEI") = CDec(RowFind("TURKEI")) + CDec(dRow.Item("URIALL_URKEI"))
        End Select

    End Sub


    ''' <summary>
    ''' Creates the total row for the current gintHINKUBN. No department is involved, so all
    ''' departments of a category share one total row.
    ''' </summary>
    Private Sub subTotal_Insert(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)


        '次のレコード作成
        RowFind = gdtbTotal.NewRow

        RowFind("HINKUBN") = gintHINKUBN

        Call subTotal_Update(intType, RowFind, dRow)

        '１レコード追加
        gdtbTotal.Rows.Add(RowFind)

    End Sub
    ''' <summary>
    ''' Type 1 adds sales URKEI, and type 2 adds stock TOT1_UKEI into ZUKEI, the same source
    ''' subMain_Update uses for ZUKEI. Each category total therefore equals the sum of that
    ''' category's department rows.
    ''' </summary>
    Private Sub subTotal_Update(ByVal intType As Integer, ByVal RowFind As DataRow, ByVal dRow As DataRow)


        Select Case intType
            Case 1
                RowFind("URKEI") = CDec(RowFind("URKEI")) + CDec(dRow.Item("URIALL_URKEI"))
            Case 2
                RowFind("ZUKEI") = CDec(RowFind("ZUKEI")) + CDec(dRow.Item("TOT1_UKEI"))
        End Select

    End Sub
    ''' <summary>
    ''' Defines gdtbMain: a two-column primary key (HINKUBN, BUMON) so Rows.Find takes a two-element
    ''' key, GROUP for sorting, and decimal figure columns that default to 0 so new rows can be
    ''' added to directly. Load calls it once.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        gdtbMain.Clear()

        Dim p_dtcKey(1) As DataColumn

        p_dtcKey(0) = gdtbMain.Columns.Add("HINKUBN", Type.GetType("System.Int32"))
        gdtbMain.Columns("HINKUBN").DefaultValue = 0
        p_dtcKey(1) = gdtbMain.Columns.Add("BUMON", Type.GetType("System.Int32"))
        gdtbMain.Columns("BUMON").DefaultValue = 0

        gdtbMain.PrimaryKey = p_dtcKey

        gdtbMain.Columns.Add("GROUP", Type.GetType("System.Int32"))
        gdtbMain.Columns("GROUP").DefaultValue = 0

        gdtbMain.Columns.Add("TURKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TURKEI").DefaultValue = 0
        gdtbMain.Columns.Add("DKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("UKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("URKEI").DefaultValue = 0
        gdtbMain.Columns.Add("SORI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("SORI").DefaultValue = 0
        gdtbMain.Columns.Add("LOSS", Type.GetType("System.Decimal"))
        gdtbMain.Columns("LOSS").DefaultValue = 0

        gdtbMain.Columns.Add("ZDKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("ZDKEI").DefaultValue = 0

        gdtbMain.Columns.Add("ZUKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("ZUKEI").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Defines gdtbTotal, keyed by HINKUBN alone, with the two totals fncCSV_Write_Item divides by.
    ''' </summary>
    Private Sub subTotalDataTable_Set()

        gdtbTotal.Clear()

        Dim p_dtcKey(0) As DataColumn

        p_dtcKey(0) = gdtbTotal.Columns.Add("HINKUBN", Type.GetType("System.Int32"))
        gdtbTotal.Columns("HINKUBN").DefaultValue = 0

        gdtbTotal.PrimaryKey = p_dtcKey

        gdtbTotal.Columns.Add("URKEI", Type.GetType("System.Decimal"))
        gdtbTotal.Columns("URKEI").DefaultValue = 0

        gdtbTotal.Columns.Add("ZUKEI", Type.GetType("System.Decimal"))
        gdtbTotal.Columns("ZUKEI").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Runs a full fetch. It reads the sales period and its day count for the turnover, empties
    ''' both tables, fetches sales and then stock, and sorts gdtbMain. It returns False when either
    ''' fetch is cancelled or the table ends up empty, and the caller then produces no output.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Dim p_blnReturn As Boolean = True
        Dim strSort As String
        Dim dtbSort As DataTable
        Dim dtvView As DataView
        Dim drvView_Row As DataRowView

        With gFrmプリント範囲

            '処理メッセージ

            If gobjCommDB.FncGET_MSG(37, 37) Then       'デバックメッセージ
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' The progress maximum is 3: step 1 is sales, step 2 is stock and step 3 is sorting.
            .CntFP.mcntFPintPbar(0) = 3  '売上、在庫 ３回 
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            Call .CntFP.Refresh()

            '集計開始日付取得 
            With gobj日付管理

                ' Unlike Disp_New_Go, the range comes from the sales period the user entered.
                ' mint通算日数 for that range becomes gintDateSA, which the CSV turnover multiplies
                ' by.
                .mintStartDate = CInt(Replace(gFrmプリント範囲.txt年月日３From.Text, "/", ""))
                .mintEndDate = CInt(Replace(gFrmプリント範囲.txt年月日３To.Text, "/", ""))
                .Fnc日付範囲取得()

                gintDateSA = .mint通算日数

            End With

            ' Both tables are emptied so that an earlier run in the same session does not add to
            ' the figures.
            gdtbMain.Clear()
            gdtbTotal.Clear()

            .CntFP.mcntFPintPbar(1) = 1  '売上
            .CntFP.cntsubFP_Disp(6)
            'データ取得（売上データ）
            p_blnReturn = Fnc売上データ_Get()
            ' The stock fetch runs only if the sales fetch was not cancelled.
            If p_blnReturn = True Then
                .CntFP.mcntFPintPbar(1) = 2  '在庫
                .CntFP.cntsubFP_Disp(6)
                p_blnReturn = Fnc在庫データ_Get() '在庫データ
            End If

            If p_blnReturn = True Then       'データ取得成功ならば、ＤＴＢにデータセットされている

                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                'データソート処理
                strSort = " HINKUBN , GROUP , BUMON "

                '出力ソート順
                dtvView = gdtbMain.DefaultView

                ' Sorting goes through the default view. Rows are imported in view order into a
                ' clone, which has the same columns and key, and gdtbMain is then pointed at that
                ' clone.
                dtvView.Sort = strSort               'ソート設定
                dtbSort = gdtbMain.Clone            'データテーブルクローン
                For Each drvView_Row In dtvView
                    dtbSort.ImportRow(drvView_Row.Row)
                Next
                gdtbMain.Clear()
                gdtbMain = dtbSort

            End If


            'データ取得処理成功にてデータあり
            If p_blnReturn = True Then

                .CntFP.mcntFPstrMsg = ""
                .CntFP.cntsubFP_Disp(5)
                Call .CntFP.Refresh()

                mdecRec_Cnt = gdtbMain.Rows.Count
                ' No rows means the sales result was empty and the stock result had no category 97
                ' or 98 rows. Message 15 is shown and the output is cancelled.
                If mdecRec_Cnt = 0 Then
                    If gobjCommDB.FncGET_MSG(15, 15) Then 'メッセージ読込み
                        MsgBox(gobjCommDB.mstrMsg_1)
                    End If
                    .CntFP.mcntFPintPbar(1) = 0
                    .CntFP.cntsubFP_Disp(6)
                    Call .CntFP.Refresh()

                    p_blnReturn = False 'データ０件キャンセル
                End If

            End If


        End With

        Return p_blnReturn

    End Function
    '**********************************************************************

    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' Button handler; e is the function key slot. A print-selection form is created on every
        ' call but shown only for preview, print and PDF. The footer's progress and message are
        ' reset before any action.
        Dim p_FrmOutPrint As New mFrmRptPrint     'プリント選択画面　オープン

        Dim p_intRet As Integer
        Dim p_frmSke As FrmSK5108_設定

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e

                ' Slot 17 opens the settings screen and then redraws the footer keys.
                Case 17
                    '設定画面
                    p_frmSke = New FrmSK5108_設定
                    p_frmSke.ShowDialog()
                    p_frmSke = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1

                    '終了
                    glngIni担当者 = .glngIni担当者
                    ' The operator number entered on the range form was copied back just above so
                    ' that FormClosed saves it. Closing both forms ends the program.
                    .Close()
                    Me.Close()

                Case 5

                    'レポートプレビュー
                    '実行チェック　OK！
                    If fnc実行条件チェック() Then
                        ' Each output first validates the entry state and runs a full fetch.
                        ' gintPrintType tells the print form which output to produce: 1 preview, 2
                        ' print, 3 PDF.
                        If Fncデータ取得実行() Then
                            gintPrintType = 1
                            p_FrmOutPrint.ShowDialog()
                            p_FrmOutPrint = Nothing
                        End If
                    End If

                Case 6

                    '印刷
                    '実行チェック　OK！
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then
                            gintPrintType = 2
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            .CntFP.cntsubFP_Disp(5)
                            Call .CntFP.Refresh()

                            p_FrmOutPrint.ShowDialog()
                            p_FrmOutPrint = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 7

                    'ＰＤＦ変換 
                    '実行チェック　OK！
                    If fnc実行条件チェック() Then
                        If Fncデータ取得実行() Then

                            If gobjCommDB.FncGET_MSG(28, 28) Then       'デバックメッセージ
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                            End If
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF file dialog must return status 0 before the print form is
                            ' shown with type 3.
                            p_intRet = subPDFFile_Out()

                            If p_intRet = 0 Then
                                gintPrintType = 3
                                p_FrmOutPrint.ShowDialog()
                                p_FrmOutPrint = Nothing
                            End If

                        End If

                    Else
                        With gobjCommDB
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        End With
                        .CntFP.cntsubFP_Disp(5)
                    End If


                ' AndAlso keeps the fetch from running when the entry check fails.
                Case 8

                    'ＣＳＶ変換
                    '実行チェック　OK！
                    If fnc実行条件チェック() AndAlso Fncデータ取得実行() Then
                        subＣＳＶ書出処理()
                        .CntFP.mcntFPstrMsg = ""
                        .CntFP.cntsubFP_Disp(5)
                    End If


            End Select

        End With

        e = 0

    End Sub
    ''' <summary>
    ''' Returns False with message 17 when the range form reports an input error. Otherwise it
    ''' copies the chosen options into globals and returns True. Radio group 1 maps to 1 or 2, group
    ''' 2 to 1 to 6 (9 when none is checked) and group 3 to 1 or 2.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        Dim p_blnData As Boolean = True

        With gFrmプリント範囲

            If .mblnERR_On = True Then
                If gobjCommDB.FncGET_MSG(17, 17) Then 'メッセージ読込み
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                End If
                .CntFP.cntsubFP_Disp(5)
                p_blnData = False
                Return p_blnData

            End If

            If .rbn1_1.Checked = True Then
                gintRbn1_Type = 1
            Else
                gintRbn1_Type = 2
            End If

            If .rbn2_1.Checked = True Then
                gintRbn2_Type = 1
            ElseIf .rbn2_2.Checked = True Then
                gintRbn2_Type = 2
            ElseIf .rbn2_3.Checked = True Then
                gintRbn2_Type = 3
            ElseIf .rbn2_4.Checked = True Then
                gintRbn2_Type = 4
            ElseIf .rbn2_5.Checked = True Then
                gintRbn2_Type = 5
            ElseIf .rbn2_6.Checked = True Then
                gintRbn2_Type = 6
            Else
                gintRbn2_Type = 9
            End If

            If .rbn3_1.Checked = True Then
                gintRbn3_Type = 1
            Else
                gintRbn3_Type = 2
            End If

            ' The rank limit is the raw text of the report box, converted implicitly to gintMax's
            ' type.
            gintMax = .txtレポートFrom.Text

        End With

        Return p_blnData
    End Function

    ''' <summary>
    ''' Turns the range-entry fields into gFrm集計明細 filter parameters. For each enabled item, flag 10
    ''' or 11 uses the free-selection list and a full range (0 to the field maximum) sets no filter.
    ''' Any other range becomes a WHERE range; with to-text flag 0 only From is used for both ends.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            '項目１：処理店舗
            If gudt項目Data(1).mintFlag <> 0 Then
                ' A terminal set to store 99999 filters by the entered stores. Any other store
                ' number restricts both fetches to that single store.
                If gintIni処理店舗 = 99999 Then  '店舗コードあり
                    '範囲（自由選択）
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()
                    Else
                        ' Only the store filter is switched off explicitly for a full range such
                        ' as 0 to 99999. The other items leave their WHERE flag as subPara_new set
                        ' it.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)

                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '項目７：部門
            If gudt項目Data(6).mintFlag <> 0 Then
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    Call sub部門_範囲_To_集計()
                Else
                    ' Department 0 to 9999 sets no filter. 10 to 20 filters 10 to 20 when the
                    ' to-text flag is 1, and 10 to 10 when it is 0.
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If

            End If

            '項目８：仕入先
            If gudt項目Data(7).mintFlag <> 0 Then
                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                    Call sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If
                    End If
                End If
            End If

            '項目９：メーカー
            If gudt項目Data(8).mintFlag <> 0 Then
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)

                        End If
                    End If
                End If
            End If

            '項目１０：クラス
            If gudt項目Data(12).mintFlag = 1 Then
                ' From the class item on, several items are applied only when their flag is
                ' exactly 1, and flag 10 or 11 gives them no filter. The product item below is the
                ' exception, applied for any non-zero flag.
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If
                End If
            End If

            '項目１１：商品
            If gudt項目Data(9).mintFlag <> 0 Then
                ' The product range counts as full when From is 0 and To is at least thirteen
                ' nines, the 13-digit maximum in its default definition.
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If

            '項目１４：担当者
            If gudt項目Data(11).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If

            '項目１２：得意先
            If gudt項目Data(10).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If

            '項目１３：委託
            If gudt項目Data(13).mintFlag = 1 Then
                ' This item's full-range test is equality with 999999999 rather than "at least".
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 _
                    And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
                Else
                    .gPara基本(19).blnWhereFlag = True
                    If gudt項目Data(13).mintToTxtFlag = 1 Then
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                    Else
                        .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                        .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
                    End If
                End If
            End If

            '項目１７：レジ番号
            If gudt項目Data(15).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If
                End If
            End If

            '項目１８：品番
            If gudt項目Data(16).mintFlag = 1 Then
                ' The product number is compared as text. A blank From and a To at or above
                ' fifteen 'z' mean no filter; otherwise the range goes into gstrHINBANFrom and
                ' gstrHINBANTo instead of numeric bounds on parameter 26.
                If gFrmプリント範囲.txt品番From.Text.Trim = "" And gFrmプリント範囲.txt品番To.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(16).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番To.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If

            '項目１９：カラー
            If gudt項目Data(17).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If

            '項目２０：サイズ
            If gudt項目Data(18).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(18).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If
            End If

            '項目２１：季節
            If gudt項目Data(19).mintFlag <> 0 Then
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)

                        End If
                    End If
                End If
            End If

            '項目２４：店頭投入日
            If gudt項目Data(23).mintFlag <> 0 Then
                ' Dates are typed with slashes, which are removed first, so 2012/04/01 becomes
                ' 20120401.
                If CLng(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", "")) = 0 And CLng(Replace(gFrmプリント範囲.txt年月日４To.Text, "/", "")) >= 99999999 Then
                Else
                    .gPara基本(35).blnWhereFlag = True
                    If gudt項目Data(23).mintToTxtFlag = 1 Then
                        .gPara基本(35).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", ""))
                        .gPara基本(35).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日４To.Text, "/", ""))
                    Else
                        .gPara基本(35).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", ""))
                        .gPara基本(35).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日４From.Text, "/", ""))
                    End If
                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Copies the codes of the stores ticked in the store selection form into a compact array and
    ''' counts them in mintTENPO_Free_MAX. Ticks True, False, True over codes 1, 2, 3 give {1, 3}
    ''' and a count of 2. With nothing ticked the array stays empty and the count is 0, while the
    ''' WHERE flag is still set.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()

        Dim p_intCnt As Integer
        Dim p_intCnt_S As Integer
        Dim p_intMax As Integer

        p_intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細

            p_intCnt_S = -1
            .gPara基本(3).blnWhereFlag = True
            .mudtTENPO_SET = New Integer() {}
            .mintTENPO_Free_MAX = 0

            .mblnTenpoFree = True

            For p_intCnt = 0 To p_intMax - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(p_intCnt).blnTSEL = True Then
                    p_intCnt_S = p_intCnt_S + 1
                    .mintTENPO_Free_MAX = p_intCnt_S + 1
                    ' ReDim Preserve grows the array by one per ticked entry, so it holds exactly
                    ' the selected codes in selection-list order.
                    ReDim Preserve .mudtTENPO_SET(p_intCnt_S)
                    .mudtTENPO_SET(p_intCnt_S) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(p_intCnt).intCd

                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same compaction for the department selection, into parameter 6 and mudtBUMON_SET.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        Dim p_intCnt As Integer
        Dim p_intCnt_S As Integer
        Dim p_intMax As Integer

        p_intMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細

            p_intCnt_S = -1
            .gPara基本(6).blnWhereFlag = True
            .mudtBUMON_SET = New Integer() {}
            .mintBUMON_Free_MAX = 0

            .mblnBumonFree = True

            For p_intCnt = 0 To p_intMax - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(p_intCnt).blnBSEL = True Then
                    p_intCnt_S = p_intCnt_S + 1
                    .mintBUMON_Free_MAX = p_intCnt_S + 1
                    ReDim Preserve .mudtBUMON_SET(p_intCnt_S)
                    .mudtBUMON_SET(p_intCnt_S) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(p_intCnt).intCd

                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same compaction for the supplier selection, into parameter 7 and mudtSIIRE_SET.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()

        Dim p_intCnt As Integer
        Dim p_intCnt_S As Integer
        Dim p_intMax As Integer

        p_intMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細

            p_intCnt_S = -1
            .gPara基本(7).blnWhereFlag = True
            .mudtSIIRE_SET = New Integer() {}
            .mintSIIRE_Free_MAX = 0

            .mblnSiireFree = True

            For p_intCnt = 0 To p_intMax - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(p_intCnt).blnSEL = True Then
                    p_intCnt_S = p_intCnt_S + 1
                    .mintSIIRE_Free_MAX = p_intCnt_S + 1
                    ReDim Preserve .mudtSIIRE_SET(p_intCnt_S)
                    .mudtSIIRE_SET(p_intCnt_S) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(p_intCnt).intCd

                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same compaction for the maker selection, into parameter 8 and mudtMAKER_SET.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        Dim p_intCnt As Integer
        Dim p_intCnt_S As Integer
        Dim p_intMax As Integer

        p_intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細

            p_intCnt_S = -1
            .gPara基本(8).blnWhereFlag = True
            .mudtMAKER_SET = New Integer() {}
            .mintMAKER_Free_MAX = 0

            .mblnMakerFree = True

            For p_intCnt = 0 To p_intMax - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(p_intCnt).blnSEL = True Then
                    p_intCnt_S = p_intCnt_S + 1
                    .mintMAKER_Free_MAX = p_intCnt_S + 1
                    ReDim Preserve .mudtMAKER_SET(p_intCnt_S)
                    .mudtMAKER_SET(p_intCnt_S) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(p_intCnt).intCd

                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same compaction for the season selection, into parameter 29 and mudtKISETU_SET.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()

        Dim p_intCnt As Integer
        Dim p_intCnt_S As Integer
        Dim p_intMax As Integer

        p_intMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細

            p_intCnt_S = -1
            .gPara基本(29).blnWhereFlag = True
            .mudtKISETU_SET = New Integer() {}
            .mintKISETU_Free_MAX = 0

            .mblnKisetuFree = True

            For p_intCnt = 0 To p_intMax - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(p_intCnt).blnSEL = True Then
                    p_intCnt_S = p_intCnt_S + 1
                    .mintKISETU_Free_MAX = p_intCnt_S + 1
                    ReDim Preserve .mudtKISETU_SET(p_intCnt_S)
                    .mudtKISETU_SET(p_intCnt_S) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(p_intCnt).intCd

                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Asks for a PDF file name through the same save-dialog fields gobjCommDB uses for CSV,
    ''' starting in the configured PDF folder, and returns the dialog status. Only 0 lets
    ''' gFrmプリント範囲_Out continue. Statuses 0, 1 and 2 show messages 29, 22 and 23, and any other
    ''' status shows message 20.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"        'ＰＤＦファイルタイトル
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"           'フィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"                           'フィルターパスワード

        'ファイルダイアログ表示 
        gobjCommDB.pfcCSV_Write_Main()

        Dim intStatus As Integer

        intStatus = gobjCommDB.mintCSV_Write_Status

        If intStatus = 0 Then
            If gobjCommDB.FncGET_MSG(29, 29) Then       'デバックメッセージ
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            'ファイル終了チェック
        ElseIf intStatus = 1 Then
            If gobjCommDB.FncGET_MSG(22, 22) Then 'デバックメッセージ
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            'ファイル存在チェック
        ElseIf intStatus = 2 Then
            If gobjCommDB.FncGET_MSG(23, 23) Then 'デバックメッセージ
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then 'デバックメッセージ
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If

        subPDFFile_Out = intStatus

    End Function


End Class
