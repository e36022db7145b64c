''' <summary>Start, settings, database, screen definition, exit, and the common rules.</summary>
Public Class StartTests

    Private Shared ReadOnly SJIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    <Fact>
    Public Sub Start_WritesDefaultDefinition_ReadsSystemMaster_ExitSavesSettings()
        ' Starting with no definition file writes the default one.
        UI.StartApp()
        Assert.True(File.Exists(UI.DefFile))
        ' Both values are read from the system master in the sample database.
        Assert.Equal(20, gint締日)
        Assert.Equal(3, gint期首)
        Assert.Equal("SK5108アウトレット売上推移表", UI.Run(Function() gFrmプリント範囲.Text))
        UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"), 1)
        ' One second is allowed for file time resolution, so a save during EndApp still counts.
        Dim datBefore As Date = Now.AddSeconds(-1)
        UI.EndApp()
        Assert.True(File.GetLastWriteTime(UI.IniFile) >= datBefore)
        Dim strIni As String = File.ReadAllText(UI.IniFile, SJIS)
        Assert.Contains("<Xml担当者>00001</Xml担当者>", strIni)
        Assert.Contains("<Xml担当Level>1</Xml担当Level>", strIni)
    End Sub

    <Fact>
    Public Sub Start_ReadsPresentDefinitionBack()
        UI.StartApp()
        UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"))
        UI.EndApp()
        ' Only the title text in the definition is changed, so the window title read back shows
        ' the definition is read and keeps the SK5108 prefix.
        Dim strDef As String = File.ReadAllText(UI.DefFile, SJIS).Replace("アウトレット売上推移表", "別名の帳票")
        UI.StartApp(strDef)
        Assert.Equal("SK5108別名の帳票", UI.Run(Function() gFrmプリント範囲.Text))
        UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"))
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub Start_UnreadableDefinition_ShowsMessage90AndEnds()
        ' The store list is turned off because the program ends at message 90 before it appears.
        UI.StartApp("<not a definition", blnStoreList:=False)
        Assert.Equal("画面定義ファイルが読めません。", UI.AnswerMsgBox())
        UI.Wait(Function() gFrmプリント範囲 Is Nothing, "program end")
        Assert.Null(UI.Failure)
    End Sub

    <Fact>
    Public Sub CommonStart_FailsOnMissingSettings_DBOpenFailsOnUnreachableServer()
        Dim obj As New ClsCommDB With {.mstrPATH = "/nonexistent"}
        Assert.False(obj.pfc共通開始(Nothing))
        ' The folder two levels above the ini file is the settings path that works.
        obj.mstrPATH = Path.GetDirectoryName(Path.GetDirectoryName(UI.IniFile))
        Assert.True(obj.pfc共通開始(Nothing))
        ' Port 1 with a 2 second timeout makes the open fail quickly.
        obj.Xml初期設定.Xmlオラクル = "Host=localhost;Port=1;Username=postgres;Database=sk5108;Timeout=2"
        Assert.False(obj.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub DateManager_CountsBothEnds_FindsClosingMonth()
        ' Counting both ends, 1 to 31 December gives 31 days.
        Dim obj As New Cls日付管理 With {.mintStartDate = 20261201, .mintEndDate = 20261231, .mint締日 = 20}
        obj.Fnc日付範囲取得()
        Assert.Equal(31, obj.mint通算日数)
        ' With closing day 20, the 15th falls in the month ending 12/20 and the 25th in the month
        ' ending 1/20.
        obj.mintStartDate = 20261215
        obj.Fnc年月範囲取得()
        Assert.Equal({20261121, 20261220}, {obj.mintStart月日付, obj.mintEnd月日付})
        obj.mintStartDate = 20261225
        obj.Fnc年月範囲取得()
        Assert.Equal({20261221, 20270120}, {obj.mintStart月日付, obj.mintEnd月日付})
        ' A closing day of 0 gives the calendar month.
        obj.mint締日 = 0
        obj.Fnc年月範囲取得()
        Assert.Equal({20261201, 20261231}, {obj.mintStart月日付, obj.mintEnd月日付})
        ' A closing day of 31 in February 2028 ends on the 29th, the last day of that leap month.
        obj.mint締日 = 31
        obj.mintStartDate = 20280210
        obj.Fnc年月範囲取得()
        Assert.Equal({20280201, 20280229}, {obj.mintStart月日付, obj.mintEnd月日付})
    End Sub

    <Fact>
    Public Sub FileChoice_StatusByAnswer_CsvLinesReplaceThenAppendInShiftJIS()
        Dim obj As New ClsCommDB With {.mstrCSV_Write_Path = "/tmp", .mstrCSV_Write_Name = "a.csv",
            .mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV", .mstrCSV_Write_Filter_Chk = ".CSV"}
        Dim strDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "sk5108choice")).FullName
        ' Each answer is paired with its expected status: the extension check ignores case, so
        ' .Csv gives 0, .txt gives 2 and cancelling gives 1.
        For Each answer In {Tuple.Create(strDir & "/out.Csv", 0), Tuple.Create(strDir & "/out.txt", 2), Tuple.Create(CStr(Nothing), 1)}
            UI.Post(Sub() obj.pfcCSV_Write_Main())
            UI.AnswerFileDialog(answer.Item1)
            UI.Wait(Function() Not UI.Forms().Any(Function(f) f.GetType().Name = "DialogForm"))
            ' The sleep gives the status time to be set after the dialog closes.
            Threading.Thread.Sleep(300)
            Assert.Equal(answer.Item2, obj.mintCSV_Write_Status)
            If answer.Item2 = 0 Then Assert.Equal(strDir, obj.mstrCSV_Write_Path)
        Next
        obj.mstrCSV_Write_File_Name = strDir & "/out.csv"
        File.WriteAllText(obj.mstrCSV_Write_File_Name, "old")
        ' False replaces the existing file and True appends; the full-width character checks that
        ' the file is written in Shift_JIS.
        Assert.True(obj.pfcCSV_Write_Item("SK5108", False, "見出し"))
        Assert.True(obj.pfcCSV_Write_Item("SK5108", True, "1,２"))
        Assert.Equal({"見出し", "1,２"}, File.ReadAllLines(obj.mstrCSV_Write_File_Name, SJIS))
        obj.mstrCSV_Write_File_Name = "/nonexistent/dir/x.csv"
        ' Writing into a folder that does not exist returns False.
        Assert.False(obj.pfcCSV_Write_Item("SK5108", True, "x"))
    End Sub

End Class
