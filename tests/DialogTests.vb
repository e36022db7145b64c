''' <summary>The range dialog, its panels, keys, checks and pick lists.</summary>
Public Class DialogTests

    ''' <summary>
    ''' Holds the edited definition once it is built, so only the first test that needs it pays for
    ''' starting and ending the program.
    ''' </summary>
    Private Shared mstrEdited As String

    ''' <summary>The default screen definition, edited: store a typed range, department, maker and season pick lists.</summary>
    Public Shared Function EditedDef() As String
        ' Starting with no definition file makes the program write its default one; ticking no
        ' store and ending with F1 leaves that file in place to be read and edited. Each Replace
        ' returns the text unchanged when its pattern is missing, so a changed default layout
        ' would silently leave the edit undone.
        If mstrEdited Is Nothing Then
            UI.StartApp()
            UI.Tick(UI.WaitForm(Function(f) f.Text = "店舗選択"))
            UI.EndApp()
            mstrEdited = File.ReadAllText(UI.DefFile, Text.Encoding.GetEncoding("Shift_JIS")).
                Replace(",0010,003,", ",0001,003,").Replace(",0000,006,", ",0010,006,").Replace(",0000,008,", ",0010,008,")
        End If
        Return mstrEdited
    End Function

    ''' <summary>
    ''' The function panel's first Label is the dialog's message line, which the key and entry
    ''' checks below read.
    ''' </summary>
    Private Shared Function Message() As String
        Return UI.Run(Function() gFrmプリント範囲.CntFP.Controls.OfType(Of Label).First().Text)
    End Function

    ''' <summary>
    ''' The box is fetched through a Func on the UI thread because StartApp builds a new gFrmプリント範囲
    ''' for each run; the tests rely on the assignment alone running the dialog's entry check.
    ''' </summary>
    Private Shared Sub Type(ByVal txt As Func(Of TextBox), ByVal strText As String)
        UI.Run(Sub() txt().Text = strText)
    End Sub

    <Fact>
    Public Sub Dialog_OpensWithHeaderKeysDatesAndStoreList()
        UI.StartApp()
        Dim frm = UI.WaitForm(Function(f) f.Text = "店舗選択")
        Assert.Equal({"本店", "駅前店", "郊外店"}, UI.Run(Function() CType(frm, Frm自由選択).mudtSET.Select(Function(u) u.strName).ToArray()))
        UI.Tick(frm)
        UI.Run(Sub()
                   With gFrmプリント範囲
                       Assert.Equal("SK5108アウトレット売上推移表", .Text)
                       Assert.Equal({"アウトレット売上推移表", "アウトレット本部", "1", "1", "00001"}, {.CntHP.mcntHP_NAME(0), .CntHP.mcntHP_NAME(1), .CntHP.mcntHP_NAME(4), .CntHP.mcntHP_NAME(6), .CntHP.mcntHP_NAME(8)})
                       Assert.StartsWith("Ver ", .CntHP.mcntHP_NAME(2))
                       Assert.Equal({True, True, True, True, True, True, True, True, False}, { .Fkey(1), .Fkey(3), .Fkey(5), .Fkey(6), .Fkey(7), .Fkey(8), .Fkey(13), .Fkey(17), .Fkey(12)})
                       Dim datToday As Date = Today
                       ' The period ends on the next 20th, today's if the day is 20 or less. Today
                       ' 2026/11/25 gives 2026/12/20 and a start of 2026/11/21; 2026/11/10 gives
                       ' 2026/11/20 and a start of 2026/10/21.
                       Dim datEnd As Date = If(datToday.Day <= 20, New Date(datToday.Year, datToday.Month, 20), New Date(datToday.Year, datToday.Month, 20).AddMonths(1))
                       Assert.Equal(datToday.ToString("yyyy/MM/dd"), .txt年月日２From.Text)
                       Assert.Equal(datEnd.AddDays(1).AddMonths(-1).ToString("yyyy/MM/dd"), .txt年月日３From.Text)
                       Assert.Equal(datEnd.ToString("yyyy/MM/dd"), .txt年月日３To.Text)
                       Assert.True(.txt年月日３To.Visible)
                       Assert.False(.txt店舗From.Visible)
                       Assert.Equal("0", .txtレポートFrom.Text)
                   End With
               End Sub)
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub PickLists_KeepTicksBetweenShowings()
        UI.StartApp(EditedDef(), blnStoreList:=False)
        ' The edited definition makes the store a typed range, so no store list opens and the test
        ' waits on the shown flag instead.
        UI.Wait(Function() gbln表示完了, "dialog")
        Assert.True(UI.Run(Function() gFrmプリント範囲.txt店舗From.Visible AndAlso gFrmプリント範囲.txt店舗To.Visible))
        ' Post, not Run, because the call opens a modal pick list and would block the test thread
        ' until it closed.
        UI.Post(Sub() gFrmプリント範囲.Sub部門自由選択())
        Dim frm = UI.WaitForm(Function(f) f.Text = "部門選択")
        Assert.Equal({10, 25, 91}, UI.Run(Function() CType(frm, Frm自由選択).mudtSET.Select(Function(u) u.intCd).ToArray()))
        UI.Tick(frm, 25)
        'focus coming back to the department button may already have reopened it (the host's Got)
        Threading.Thread.Sleep(300)
        If Not UI.Forms().Any(Function(f) f.Text = "部門選択") Then UI.Post(Sub() gFrmプリント範囲.Sub部門自由選択())
        frm = UI.WaitForm(Function(f) f.Text = "部門選択")
        ' The reopened list must show only 25 ticked, proving the ticks survived the close and
        ' reopen.
        Assert.Equal({False, True, False}, UI.Run(Function() frm.Controls.OfType(Of CheckedListBox).First().Items.Cast(Of Object).Select(Function(o, i) frm.Controls.OfType(Of CheckedListBox).First().GetItemChecked(i)).ToArray()))
        UI.Run(Sub() frm.Close())
        Assert.Equal({False, True, False}, UI.Run(Function() gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET.Select(Function(u) u.blnBSEL).ToArray()))
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub BadEntries_SetTheError_AndKeysOnlyShowMessage17()
        UI.StartApp(EditedDef(), blnStoreList:=False)
        UI.Wait(Function() gbln表示完了, "dialog")
        Dim txtStore As Func(Of TextBox) = Function() gFrmプリント範囲.txt店舗From
        Dim txtSales As Func(Of TextBox) = Function() gFrmプリント範囲.txt年月日３From
        ' With To at 6, From 5 passes while From 7 fails by lying above To.
        Type(Function() gFrmプリント範囲.txt店舗To, "6")
        For Each c In {Tuple.Create(txtStore, "5", "1a"), Tuple.Create(txtSales, "2026/11/21", "2026/13/45"),
                       Tuple.Create(txtSales, "2026/11/21", "2099/12/31"), Tuple.Create(txtStore, "5", "7"),
                       Tuple.Create(txtSales, "2026/11/21", "0000/00/00")}
            Type(c.Item1, c.Item2)
            ' The good value comes first, so the bad one is seen to set the error rather than find
            ' it already set.
            Assert.False(UI.Run(Function() gFrmプリント範囲.mblnERR_On))
            Type(c.Item1, c.Item3)
            Assert.True(UI.Run(Function() gFrmプリント範囲.mblnERR_On), c.Item3)
            Assert.StartsWith("入力エラーがあります。", Message())
            For Each intKey In {5, 6, 7, 8}
                ' Clearing the message first makes the assertion prove that the key itself wrote
                ' the message again.
                UI.Run(Sub() gFrmプリント範囲.CntFP.mcntFPstrMsg = "")
                UI.Key(intKey)
                ' Queued behind the posted click, this runs after it and then pumps whatever the
                ' click posted in turn.
                UI.Run(Sub() Application.DoEvents())
                'F7 clears the message again after the check
                Assert.Equal(If(intKey = 7, "", "入力エラーがあります。"), Message())
                Assert.DoesNotContain(UI.Forms(), Function(f) TypeOf f Is Frm集計明細 OrElse f.GetType().Name = "DialogForm")
            Next
            ' Restoring the good value lets the next case start with no error.
            Type(c.Item1, c.Item2)
        Next
        Type(Function() gFrmプリント範囲.txt年月日４From, "20261101")
        Assert.False(UI.Run(Function() gFrmプリント範囲.mblnERR_On))
        UI.EndApp()
    End Sub

    <Fact>
    Public Sub F3Resets_ShiftF1ChangesStaffOnlyToAKnownOne_F1SavesIt()
        UI.StartApp(EditedDef(), blnStoreList:=False)
        UI.Wait(Function() gbln表示完了, "dialog")
        Type(Function() gFrmプリント範囲.txt店舗From, "12")
        Type(Function() gFrmプリント範囲.txt年月日２From, "2020/01/01")
        UI.Key(3)
        UI.Wait(Function() gFrmプリント範囲.txt店舗From.Text = "0", "reset")
        Assert.Equal(Today.ToString("yyyy/MM/dd"), UI.Run(Function() gFrmプリント範囲.txt年月日２From.Text))
        For Each strNo In {"2", "9"}
            UI.Key(13)
            ' The staff prompt is picked as any visible window with a text box other than the
            ' range dialog.
            Dim frm = UI.WaitForm(Function(f) f.Controls.OfType(Of TextBox).Any() AndAlso Not TypeOf f Is Frmプリント範囲, "staff prompt")
            UI.Run(Sub()
                       frm.Controls.OfType(Of TextBox).First().Text = strNo
                       frm.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                   End Sub)
            UI.Wait(Function() Not frm.Visible, "prompt closed")
        Next
        ' Staff 9 is refused, its number shown in the message, and the header keeps staff 2 from
        ' the first pass.
        Assert.Contains("9", Message())
        Assert.Equal("00002", UI.Run(Function() gFrmプリント範囲.CntHP.mcntHP_NAME(8)))
        UI.EndApp()
        ' The file is read only after EndApp, because F1 is what writes the staff to it.
        Assert.Contains("<Xml担当者>00002</Xml担当者>", File.ReadAllText(UI.IniFile, Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub NnsTextBox_TakesKeysUpToTheShiftJISByteLimit()
        Dim txt As New NnsTextBox.NnsTextBox With {.mintNnsMaxByte = 4}
        Dim fnc = Function(strText As String, chr As Char) As Boolean
                      txt.Text = strText
                      ' The caret sits at the end with nothing selected, so the key would add to
                      ' the text rather than replace any of it.
                      txt.SelectionStart = strText.Length
                      Dim e As New KeyPressEventArgs(chr)
                      ' Calling OnKeyPress through reflection dispatches virtually, so
                      ' NnsTextBox's own key handling runs; Handled set to true means the key was
                      ' refused.
                      GetType(TextBox).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(txt, {e})
                      Return Not e.Handled
                  End Function
        ' Full-width letters count two Shift_JIS bytes and half-width one: 2+1+1 makes 4 and is
        ' taken, 2+1+2 and 2+2+1 make 5 and are refused, and backspace always passes.
        Assert.True(fnc("ＡB", "C"c))
        Assert.False(fnc("ＡB", "Ｃ"c))
        Assert.False(fnc("ＡＢ", "C"c))
        Assert.True(fnc("ＡＢ", ChrW(8)))
    End Sub

End Class
