''' <summary>
''' The range dialog. It is built at run time from the definition arrays the host hands it: a
''' caption and From/To boxes (or a pick-list button) for items 1 to 23, the check and radio
''' groups, the header panel and the function panel. Everything it does is reported to the host
''' through its events.
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>
    ''' The argument is the function key number 1–24. The other events carry an item number, a box
    ''' number or a focus code.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public gobjCommDB As ClsCommDB
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mstr画面定義_File As String = ""
    Public glngIni担当者 As Long
    ''' <summary>
    ''' The host must fill these before Load. OnLoad reads gudt項目Data 1–23, the check data 1–2 and
    ''' the radio data 1–3, so index 0 of each is never read.
    ''' </summary>
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    ''' <summary>
    ''' Key flags indexed 1–24, like CntFP's arrays. subKey ignores a key whose flag is False, and
    ''' subFkey_Function copies the flags to the panel.
    ''' </summary>
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    ''' <summary>True while a shown box holds what the fetch cannot read.</summary>
    Public mblnERR_On As Boolean

    Public CntHP As New CntHP
    Public WithEvents CntFP As New CntFP

    ''' <summary>
    ''' Each name in a Dim ... As New list gets its own NnsTextBox instance.
    ''' </summary>
    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To As New NnsTextBox.NnsTextBox
    Public txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo As New NnsTextBox.NnsTextBox
    Public txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As New NnsTextBox.NnsTextBox
    Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番To As New NnsTextBox.NnsTextBox
    Public txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox
    Public txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As New NnsTextBox.NnsTextBox
    Public lbl年月 As New Label

    Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8 As New CheckBox
    Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As New CheckBox
    Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8 As New RadioButton
    Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8 As New RadioButton
    Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As New RadioButton

    ''' <summary>
    ''' Field initializers run before New, so gobjTenpo, gobjBumon and gobjMaker must already exist
    ''' when this form is created. Each pick form lives as long as this form, which is why its ticks
    ''' persist.
    ''' </summary>
    Public gFrm店舗選択 As New Frm自由選択("店舗選択", gobjTenpo)
    Public gFrm部門選択 As New Frm自由選択("部門選択", gobjBumon)
    Public gFrm仕入選択 As New Frm自由選択("仕入先選択", New ClsMaster("siire"))
    Public gFrmメーカー選択 As New Frm自由選択("メーカー選択", gobjMaker)
    Public gFrm季節選択 As New Frm自由選択("季節選択", New ClsMaster("kisetu"))

    ''' <summary>
    ''' Index 0 is Nothing, so the array index equals the item number used throughout: 1 to 23.
    ''' </summary>
    Private mtxtFrom(23), mtxtTo(23) As NnsTextBox.NnsTextBox
    Private ReadOnly mlblName(23) As Label
    Private ReadOnly mbtn選択(23) As Button
    ''' <summary>
    ''' Makes sure ShownGo and Disp_New_Go are raised only once.
    ''' </summary>
    Private mblnShown As Boolean
    ''' <summary>
    ''' True only while the panel message was written by subInputCheck. This lets the check clear
    ''' its own error without wiping other messages.
    ''' </summary>
    Private mblnErrMsg As Boolean

    Public Sub New()
        Text = gstrPGMID
        ClientSize = New Size(1000, 700)
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
        Controls.Add(CntHP)
        Controls.Add(CntFP)
        gcntFP = CntFP
        ' The order here fixes the item numbers. Item 16 is txt品番, and item 22 is txt年月日２; the
        ' special cases for 16 and 22 below depend on this order.
        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From, txtメーカーFrom,
            txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom, txt品番From, txtカラーFrom,
            txtサイズFrom, txt季節From, txt年月日From, txt年月日２From, txt年月日３From, txt年月日４From}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To, txtメーカーTo,
            txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo, txt品番To, txtカラーTo,
            txtサイズTo, txt季節To, txt年月日To, txt年月日２To, txt年月日３To, txt年月日４To}
    End Sub

    ''' <summary>
    ''' intGroup picks the array (anything other than 1 or 2 picks arr3), and intBox is 1-based.
    ''' </summary>
    Private Shared Function FncPick(Of T)(ByVal intGroup As Integer, ByVal intBox As Integer, ByVal arr1() As T, ByVal arr2() As T, ByVal arr3() As T) As T
        Return If(intGroup = 1, arr1, If(intGroup = 2, arr2, arr3))(intBox - 1)
    End Function

    ''' <summary>Builds the controls from the definition arrays the host has handed over.</summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim intI As Integer
        '担当者: the program's, until Shift+F1 changes it
        glngIni担当者 = ModGlobal.glngIni担当者
        For intI = 1 To 23
            Dim intItem As Integer = intI
            Dim udt As udt項目Data = gudt項目Data(intI)
            ' Item 2 uses the public lbl年月 so the host can change that caption itself.
            mlblName(intI) = If(intI = 2, lbl年月, New Label)
            With mlblName(intI)
                .Text = Replace(udt.mstrName, "*", "").Trim
                ' The caption ends 5 px left of the From box and is right-aligned.
                .SetBounds(udt.mintPosX - 170, udt.mintPosY + 3, 165, 20)
                .TextAlign = ContentAlignment.MiddleRight
                ' The caption shows for flags 1, 10 and 11. The boxes show only for flag 1, and
                ' flags 10 and 11 may show a pick button instead.
                .Visible = udt.mintFlag = 1 OrElse udt.mintFlag = 10 OrElse udt.mintFlag = 11
            End With
            Controls.Add(mlblName(intI))
            ' Box width from the byte limit, with a minimum of 4. For example, 8 bytes gives
            ' 8×9+12 = 84 px, and 2 bytes is treated as 4, giving 48 px.
            Dim intW As Integer = Math.Max(udt.mintNnsMaxByte, 4) * 9 + 12
            For Each txt In {mtxtFrom(intI), mtxtTo(intI)}
                txt.mintNnsMaxByte = udt.mintNnsMaxByte
                txt.Width = intW
                txt.Top = udt.mintPosY
                ' The handlers are attached before sub初期値設定 runs. Each start value therefore
                ' already raises subInputCheck and Txtchg during Load.
                AddHandler txt.TextChanged, Sub() subText変更(intItem)
                AddHandler txt.KeyPress, Sub() RaiseEvent Frmプリント範囲_TxtIn(intItem)
                AddHandler txt.Enter, Sub() RaiseEvent Frmプリント範囲_Got(intItem)
                AddHandler txt.Leave, Sub() RaiseEvent Frmプリント範囲_Lost(intItem)
                Controls.Add(txt)
            Next
            mtxtFrom(intI).Left = udt.mintPosX
            ' The To box is placed 30 px after the From box, leaving room for the "～" label at +6.
            mtxtTo(intI).Left = udt.mintPosX + intW + 30
            mtxtFrom(intI).Visible = udt.mintFlag = 1
            mtxtTo(intI).Visible = udt.mintFlag = 1 AndAlso udt.mintToTxtFlag = 1
            If mtxtTo(intI).Visible Then
                Controls.Add(New Label With {.Text = "～", .Left = udt.mintPosX + intW + 6, .Top = udt.mintPosY + 3, .Width = 20})
            End If
            ' Only items 1, 6, 7, 8 and 19 can have a pick button. Their position in this list,
            ' 0–4, makes focus codes 101–105; for example, item 8 reports 104.
            Dim intPick As Integer = Array.IndexOf({1, 6, 7, 8, 19}, intI)
            If intPick >= 0 AndAlso (udt.mintFlag = 10 OrElse udt.mintFlag = 11) Then
                mbtn選択(intI) = New Button With {.Text = "選択...", .Left = udt.mintPosX, .Top = udt.mintPosY - 2, .Width = 90, .Height = 26}
                AddHandler mbtn選択(intI).Click, Sub() sub自由選択(intItem)
                AddHandler mbtn選択(intI).Enter, Sub() RaiseEvent Frmプリント範囲_Got(101 + intPick)
                AddHandler mbtn選択(intI).Leave, Sub() RaiseEvent Frmプリント範囲_Lost(101 + intPick)
                Controls.Add(mbtn選択(intI))
            End If
        Next
        ' Start values are set here, after all 23 items exist. The error check therefore sees
        ' every box.
        sub初期値設定()

        'チェックボックス・ラジオボタン
        Dim chk1() As CheckBox = {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8}
        Dim chk2() As CheckBox = {chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8}
        Dim rbn1() As RadioButton = {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8}
        Dim rbn2() As RadioButton = {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8}
        Dim rbn3() As RadioButton = {rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8}
        For intG = 1 To 5
            ' Groups 1–2 take the check data. Groups 3–5 take radio data 1–3.
            Dim udt As udtボックス項目Data = If(intG <= 2, gudtチェックボックス項目Data(intG), gudtラジオボックス項目Data(intG - 2))
            Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm, .Left = udt.mintLocationX, .Top = udt.mintLocationY,
                .Width = udt.mintSizeWidth, .Height = udt.mintSizeHeight, .Visible = udt.mintFlag = 1}
            Controls.Add(gbx)
            Dim blnFirst As Boolean = True
            For intBox = 1 To 8
                Dim intN As Integer = intBox
                ' For check groups, chk2 is also passed as arr3, which FncPick never reaches for
                ' groups 1 and 2.
                Dim ctl As ButtonBase = If(intG <= 2, CType(FncPick(intG, intBox, chk1, chk2, chk2), ButtonBase), FncPick(intG - 2, intBox, rbn1, rbn2, rbn3))
                ' CallByName reads the structure's members late-bound by building the name, such
                ' as "mblnchkNm3Flag". Those exact member names must exist in udtボックス項目Data, or
                ' this throws at run time.
                Dim blnFlag As Boolean = CallByName(udt, "mblnchkNm" & intBox & "Flag", CallType.Get)
                ctl.Text = CallByName(udt, "mstrchkNm" & intBox, CallType.Get)
                ctl.Left = CallByName(udt, "mintchkNm" & intBox & "_X", CallType.Get)
                ctl.Top = CallByName(udt, "mintchkNm" & intBox & "_Y", CallType.Get)
                ctl.AutoSize = True
                ctl.Visible = blnFlag
                gbx.Controls.Add(ctl)
                Select Case intG
                    Case 1 : AddHandler CType(ctl, CheckBox).CheckedChanged, Sub() RaiseEvent Frmプリント範囲_Chk1Chg(intN)
                    Case 2 : AddHandler CType(ctl, CheckBox).CheckedChanged, Sub() RaiseEvent Frmプリント範囲_Chk2chg(intN)
                    Case 3 : AddHandler CType(ctl, RadioButton).CheckedChanged, Sub() RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                    Case 4 : AddHandler CType(ctl, RadioButton).CheckedChanged, Sub() RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                    Case 5 : AddHandler CType(ctl, RadioButton).CheckedChanged, Sub() RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
                End Select
                ' Checks the first visible radio button in each radio group. This already raises
                ' the matching Rbn event during Load.
                If intG > 2 AndAlso blnFlag AndAlso blnFirst Then
                    CType(ctl, RadioButton).Checked = True
                    blnFirst = False
                End If
            Next
        Next
        ' The base OnLoad runs last, so Load handlers see the finished controls.
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        If mblnShown Then Exit Sub
        mblnShown = True
        RaiseEvent Frmプリント範囲_ShownGo()
        ' Raised in this order. Disp_New_Go is the same event F3 raises after a reset.
        RaiseEvent Frmプリント範囲_Disp_New_Go()
    End Sub

    ''' <summary>Every box, shown or not, takes its definition's start value.</summary>
    Private Sub sub初期値設定()
        For intI = 1 To 23
            With gudt項目Data(intI)
                ' Item 16 takes text start values. Date items are formatted from the number: 0
                ' becomes "0000/00/00" and 99999999 becomes "9999/99/99", which FncDateOK accepts.
                If intI = 16 Then
                    mtxtFrom(intI).Text = .mstrInitFrom
                    mtxtTo(intI).Text = .mstrInitTo
                ElseIf .mintNoteFlag = 2 Then
                    mtxtFrom(intI).Text = Format(.mlngInitFrom, "0000/00/00")
                    mtxtTo(intI).Text = Format(.mlngInitTo, "0000/00/00")
                Else
                    mtxtFrom(intI).Text = CStr(.mlngInitFrom)
                    mtxtTo(intI).Text = CStr(.mlngInitTo)
                End If
            End With
        Next
    End Sub

    Private Sub subText変更(ByVal intItem As Integer)
        subInputCheck()
        RaiseEvent Frmプリント範囲_Txtchg(intItem)
    End Sub

    ''' <summary>
    ''' Sets mblnERR_On while a shown box holds what the fetch cannot read, and shows the input
    ''' error with the item's guidance in the function panel.
    ''' </summary>
    Private Sub subInputCheck()
        ' Returns early while the definitions or the boxes are not there yet.
        If gudt項目Data Is Nothing OrElse mtxtFrom(1) Is Nothing Then Exit Sub
        Dim intErr As Integer = 0
        For intI = 1 To 23
            ' Only items shown as boxes (flag 1) are checked. Hidden items and pick-button items
            ' are skipped.
            If gudt項目Data(intI).mintFlag <> 1 Then Continue For
            Dim blnTo As Boolean = gudt項目Data(intI).mintToTxtFlag = 1
            Dim strFrom As String = mtxtFrom(intI).Text, strTo As String = mtxtTo(intI).Text
            Dim blnOK As Boolean
            If intI = 16 Then
                ' Item 16 is compared as text in ordinal order. For example, From "A10" and To
                ' "A9" passes, because "1" sorts before "9".
                blnOK = Not blnTo OrElse String.CompareOrdinal(strFrom.Trim, strTo.Trim) <= 0
            ElseIf gudt項目Data(intI).mintNoteFlag = 2 Then
                ' Dates are compared as numbers after the slashes are removed. From "0000/00/00"
                ' and To "9999/99/99" gives 0 ≤ 99999999, which passes; the reverse fails.
                blnOK = FncDateOK(strFrom, intI) AndAlso (Not blnTo OrElse (FncDateOK(strTo, intI) AndAlso
                    CLng(Replace(strFrom, "/", "")) <= CLng(Replace(strTo, "/", ""))))
            Else
                ' Only digits are allowed: no sign, no point, and not empty. The comparison is
                ' numeric, so From "9" and To "10" passes.
                blnOK = FncDigits(strFrom) AndAlso (Not blnTo OrElse (FncDigits(strTo) AndAlso CDec(strFrom) <= CDec(strTo)))
            End If
            If Not blnOK Then
                ' Only the first failing item is reported; its guidance becomes the message.
                intErr = intI
                Exit For
            End If
        Next
        mblnERR_On = intErr <> 0
        If mblnERR_On Then
            Dim strMsg As String = ""
            ' Message 17, when the table has it, is put in front of the item's guidance.
            If gobjCommDB IsNot Nothing AndAlso gobjCommDB.FncGET_MSG(17, 17) Then strMsg = gobjCommDB.mstrMsg_1 & "  "
            CntFP.mcntFPstrMsg = strMsg & gudt項目Data(intErr).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
            mblnErrMsg = True
        ElseIf mblnErrMsg Then
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            mblnErrMsg = False
        End If
    End Sub

    Private Shared Function FncDigits(ByVal str As String) As Boolean
        Return str <> "" AndAlso str.All(Function(c) c >= "0"c AndAlso c <= "9"c)
    End Function

    ''' <summary>
    ''' A date yyyy/MM/dd or yyyyMMdd, or one of the start values 0000/00/00 and 9999/99/99; not for
    ''' the sales period (item 22), whose days the fetch counts.
    ''' </summary>
    Private Shared Function FncDateOK(ByVal str As String, ByVal intItem As Integer) As Boolean
        Dim dat As Date
        ' Item 22 must hold a real date; it does not accept the two start values.
        Return (intItem <> 22 AndAlso (str = "0000/00/00" OrElse str = "9999/99/99")) OrElse
            Date.TryParseExact(str, {"yyyy/MM/dd", "yyyyMMdd"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dat)
    End Function

    Public Sub subFkey_Function()
        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            ' F1–F12 map to 1–12, and Shift adds 12. For example, Shift+F3 becomes 15.
            subKey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Private Sub CntFP_FP_Click(ByVal intKey As Integer) Handles CntFP.FP_Click
        subKey(intKey)
    End Sub

    ''' <summary>Each enabled function key goes to the host; then F3 resets the entries and Shift+F1 changes the staff.</summary>
    Private Sub subKey(ByVal intKey As Integer)
        ' A disabled key does nothing, whether it comes from the keyboard or from a panel click.
        If Not Fkey(intKey) Then Exit Sub
        ' The host hears the key before the local action. For F3, the host sees the key before the
        ' entries are reset.
        RaiseEvent Frmプリント範囲_Out(intKey)
        Select Case intKey
            Case 3
                sub初期値設定()
                ' Set here and never cleared in this form.
                mblnChk_Cancel = True
                RaiseEvent Frmプリント範囲_Disp_New_Go()
            Case 13
                ' InputBox returns "" on cancel, and sub担当者変更 ignores "".
                sub担当者変更(InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000")))
        End Select
    End Sub

    ''' <summary>Takes the staff number when the staff master has it; the header follows.</summary>
    Private Sub sub担当者変更(ByVal strNo As String)
        If strNo.Trim = "" Then Exit Sub
        ' A name of "" from the staff master means no row, so the number is refused.
        If FncDigits(strNo.Trim) AndAlso gobjTanto.Fnc名称取得(CLng(strNo)) <> "" Then
            glngIni担当者 = CLng(strNo)
            ' Header slot 8 shows the staff number as five digits, for example 42 becomes "00042".
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
            CntFP.mcntFPstrMsg = ""
        Else
            CntFP.mcntFPstrMsg = "担当者番号 " & strNo.Trim & " は登録されていません。"
        End If
        CntFP.cntsubFP_Disp(5)
    End Sub

    ''' <summary>
    ''' Takes item numbers as in mtxtFrom. Supplier (item 7) has no public Sub of its own.
    ''' </summary>
    Private Sub sub自由選択(ByVal intItem As Integer)
        Select Case intItem
            Case 1 : Sub店舗自由選択()
            Case 6 : Sub部門自由選択()
            Case 7 : gFrm仕入選択.Sub表示(mcnnMate)
            Case 8 : Subメーカー自由選択()
            Case 19 : Sub季節自由選択()
        End Select
    End Sub

    Public Sub Sub店舗自由選択()
        gFrm店舗選択.Sub表示(mcnnMate)
    End Sub

    Public Sub Sub部門自由選択()
        gFrm部門選択.Sub表示(mcnnMate)
    End Sub

    Public Sub Subメーカー自由選択()
        gFrmメーカー選択.Sub表示(mcnnMate)
    End Sub

    Public Sub Sub季節自由選択()
        gFrm季節選択.Sub表示(mcnnMate)
    End Sub

End Class
