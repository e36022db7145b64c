Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as a user does: one thread runs every form, as the program's message loop
''' would; the test thread waits for windows to show and acts on them.
''' </summary>
Public Class UI

    Private Shared mpump As Form
    ''' <summary>An exception a form's code let out on the UI thread.</summary>
    Public Shared Failure As Exception
    Public Shared ReadOnly IniFile As String
    Public Shared ReadOnly DefFile As String
    Private Shared ReadOnly mbytIni As Byte()

    Shared Sub New()
        Dim evt As New ManualResetEvent(False)
        Dim frmPump As Form = Nothing
        'The thread must not touch this class's shared fields while this constructor runs.
        Dim th As New Thread(Sub()
                                 frmPump = New Form
                                 Dim h = frmPump.Handle
                                 evt.Set()
                                 Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
                                 AddHandler Application.ThreadException, Sub(s, e) Failure = e.Exception
                                 Application.Run()
                             End Sub)
        th.IsBackground = True
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        evt.WaitOne()
        mpump = frmPump
        'The program reads its INI folder beside the running exe, here the test host: lay it there.
        Dim strIniDir As String = Application.StartupPath & "/INI"
        Dim blnMade As Boolean = Not Directory.Exists(strIniDir)
        Directory.CreateDirectory(strIniDir)
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If blnMade Then Directory.Delete(strIniDir, True)
        IniFile = strIniDir & "/初期設定.xml"
        DefFile = strIniDir & "/SK5108_ｱｳﾄﾚｯﾄ売上推移表.xml"
        mbytIni = File.ReadAllBytes(AppDomain.CurrentDomain.BaseDirectory & "/INI/初期設定.xml")
    End Sub

    Public Shared Function Run(Of T)(ByVal f As Func(Of T)) As T
        Return CType(mpump.Invoke(f), T)
    End Function

    Public Shared Sub Run(ByVal a As Action)
        mpump.Invoke(a)
    End Sub

    ''' <summary>Starts a on the UI thread and returns at once (for what opens a modal window).</summary>
    Public Shared Sub Post(ByVal a As Action)
        'Mono drops what a BeginInvoke'd call lets out: keep it as the program's failure.
        mpump.BeginInvoke(Sub()
                              Try
                                  a()
                              Catch ex As Exception
                                  Failure = ex
                              End Try
                          End Sub)
    End Sub

    Public Shared Sub Wait(ByVal cond As Func(Of Boolean), Optional ByVal strWhat As String = "condition")
        Dim sw = Stopwatch.StartNew()
        Do Until Run(cond)
            If Failure IsNot Nothing Then Throw New Exception("the program failed", Failure)
            If sw.Elapsed.TotalSeconds > 30 Then Throw New TimeoutException("waited for " & strWhat)
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>The open windows, the newest last.</summary>
    Public Shared Function Forms() As List(Of Form)
        Return Run(Function() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList())
    End Function

    Public Shared Function WaitForm(ByVal pred As Func(Of Form, Boolean), Optional ByVal strWhat As String = "window") As Form
        Dim frm As Form = Nothing
        Wait(Function()
                 frm = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso pred(f))
                 Return frm IsNot Nothing
             End Function, strWhat)
        Return frm
    End Function

    Public Shared Function WaitForm(Of T As Form)() As T
        Return CType(WaitForm(Function(f) TypeOf f Is T, GetType(T).Name), T)
    End Function

    Private Shared Function FncField(ByVal obj As Object, ByVal strName As String) As Object
        Dim typ = obj.GetType()
        Do While typ IsNot Nothing
            Dim fi = typ.GetField(strName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
            If fi IsNot Nothing Then Return fi.GetValue(obj)
            typ = typ.BaseType
        Loop
        Return Nothing
    End Function

    ''' <summary>Waits for a message box, reads it and presses OK.</summary>
    Public Shared Function AnswerMsgBox() As String
        Dim frm = WaitForm(Function(f) f.GetType().Name = "MessageBoxForm", "message box")
        Dim strText As String = Run(Function() CStr(FncField(frm, "msgbox_text")))
        Run(Sub() frm.Close())
        Return strText
    End Function

    ''' <summary>Waits for the file dialog, then saves as strFile, or cancels when strFile is Nothing.</summary>
    Public Shared Sub AnswerFileDialog(ByVal strFile As String)
        Dim frm = WaitForm(Function(f) f.GetType().Name = "DialogForm", "file dialog")
        Run(Sub()
                Dim lstBtn = frm.Controls.OfType(Of Button)().ToList()
                If strFile Is Nothing Then
                    lstBtn.First(Function(b) b.Text = "Cancel").PerformClick()
                Else
                    frm.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).Last().Text = strFile
                    lstBtn.First(Function(b) b.Text = "Save").PerformClick()
                End If
            End Sub)
    End Sub

    Private Shared mintKeysRunning As Integer

    ''' <summary>
    ''' Presses function key n (1 to 24) on the range dialog's function panel once, as for a user,
    ''' the last key's work has ended and the dialog takes clicks again: a modal window that is
    ''' closing still disables it and drops a click there, and a window's closing may pump one in.
    ''' </summary>
    Public Shared Sub Key(ByVal intKey As Integer)
        Dim btn As Button = Run(Function() gFrmプリント範囲.CntFP.Controls.OfType(Of Button).
            First(Function(b) b.Top = If(intKey > 12, 26, 60) AndAlso b.Left = 4 + ((intKey - 1) Mod 12) * 83))
        Wait(Function() mintKeysRunning = 0 AndAlso btn.CanSelect, "F" & intKey & " enabled")
        Interlocked.Increment(mintKeysRunning)
        Post(Sub()
                 Try
                     btn.PerformClick()
                 Finally
                     Interlocked.Decrement(mintKeysRunning)
                 End Try
             End Sub)
    End Sub

    ''' <summary>
    ''' Starts the program with fresh shared objects, as a new process has them, and waits for the
    ''' range dialog. strDef replaces the screen definition file (Nothing: none, so the default is
    ''' written).
    ''' </summary>
    Public Shared Sub StartApp(Optional ByVal strDef As String = Nothing, Optional ByVal blnStoreList As Boolean = True)
        Failure = Nothing
        File.WriteAllBytes(IniFile, mbytIni)
        If File.Exists(DefFile) Then File.Delete(DefFile)
        If strDef IsNot Nothing Then File.WriteAllText(DefFile, strDef, Text.Encoding.GetEncoding("Shift_JIS"))
        Run(Sub()
                gdtbMain = New DataTable
                gdtbTotal = New DataTable
                mcnnMate = New Npgsql.NpgsqlConnection
                gobjCommDB = New ClsCommDB
                gobjTenpo = New ClsMaster("tenpo")
                gobjBumon = New ClsMaster("bumon")
                gobjTanto = New ClsMaster("tanto")
                gobjMaker = New ClsMaster("maker")
                gobjSName = New ClsMaster("sname")
                gobjHinban = New ClsMasterBase
                gobjKikak = New ClsMasterBase
                gobjSystm = New ClsSystm
                gobj日付管理 = New Cls日付管理
                gFrmMs_Get = New FrmMs_Get
                gFrm集計明細 = New Frm集計明細
                gFrmプリント範囲 = New Frmプリント範囲
                gstrPrinterNm = ""
                SK5108.My.MyProject.Forms.mFrmSK5108 = Nothing
            End Sub)
        Post(Sub() SK5108.My.MyProject.Forms.mFrmSK5108.Show())
        If blnStoreList Then WaitForm(Function(f) f.Text = "店舗選択", "store list")
    End Sub

    ''' <summary>Ticks the rows whose codes are given in an open pick list and closes it.</summary>
    Public Shared Sub Tick(ByVal frm As Form, ByVal ParamArray intCd() As Integer)
        Run(Sub()
                Dim lst = frm.Controls.OfType(Of CheckedListBox).First()
                Dim pick = CType(frm, Frm自由選択)
                For intI = 0 To pick.mudtSET.Length - 1
                    lst.SetItemChecked(intI, intCd.Contains(pick.mudtSET(intI).intCd))
                Next
                frm.Close()
            End Sub)
        Wait(Function() Not frm.Visible, "pick list closed")
    End Sub

    ''' <summary>F1, then waits until the program has ended.</summary>
    Public Shared Sub EndApp()
        Key(1)
        Wait(Function() gFrmプリント範囲 Is Nothing, "program end")
    End Sub

End Class
