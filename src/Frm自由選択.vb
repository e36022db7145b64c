''' <summary>
''' A pick list: the codes and names of one master, each with a tick. The range dialog keeps one
''' for each of store, department, supplier, maker and season; the ticks stay between showings.
''' </summary>
Public Class Frm自由選択
    Inherits Form

    ''' <summary>
    ''' blnTSEL and blnBSEL both just return blnSEL.
    ''' </summary>
    Public Structure udt選択Data
        Public intCd As Integer
        Public strName As String
        Public blnSEL As Boolean
        Public ReadOnly Property blnTSEL As Boolean
            Get
                Return blnSEL
            End Get
        End Property
        Public ReadOnly Property blnBSEL As Boolean
            Get
                Return blnSEL
            End Get
        End Property
    End Structure

    Public mobjMaster As ClsMaster
    ''' <summary>
    ''' An empty array means the master has not been read yet. Sub表示 reads it once.
    ''' </summary>
    Public mudtSET() As udt選択Data = {}
    Private ReadOnly mlst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private ReadOnly mbtnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .Height = 32}

    Public Sub New(ByVal strTitle As String, ByVal objMaster As ClsMaster)
        Text = strTitle
        mobjMaster = objMaster
        ClientSize = New Size(320, 420)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(mlst)
        Controls.Add(mbtnOK)
        AcceptButton = mbtnOK
        AddHandler mbtnOK.Click, Sub() Close()
        ' ItemCheck fires before the check changes, so e.NewValue is what gets stored. List index
        ' equals array index because both are filled in the same order.
        AddHandler mlst.ItemCheck, Sub(s, e) mudtSET(e.Index).blnSEL = (e.NewValue = CheckState.Checked)
    End Sub

    ''' <summary>Shows the list, reading the master's rows the first time.</summary>
    Public Sub Sub表示(ByVal cnnMate As Npgsql.NpgsqlConnection)
        ' A master with no rows leaves the array empty (ReDim to -1), so the read is repeated on
        ' each showing.
        If mudtSET.Length = 0 Then
            ' The given connection is used only when the master has none of its own.
            If mobjMaster.mcnnMate Is Nothing Then mobjMaster.mcnnMate = cnnMate
            Dim dtb As DataTable = mobjMaster.Fnc一覧取得()
            ReDim mudtSET(dtb.Rows.Count - 1)
            For intI = 0 To dtb.Rows.Count - 1
                mudtSET(intI).intCd = CInt(dtb.Rows(intI)("cd"))
                mudtSET(intI).strName = CStr(dtb.Rows(intI)("name"))
                ' The "0" format adds no padding, so code 7 shows as "7".
                mlst.Items.Add(Format(mudtSET(intI).intCd, "0") & "  " & mudtSET(intI).strName)
            Next
        End If
        ' Modal. Close on a modal dialog only hides it, so the same form and its ticks can be
        ' shown again.
        ShowDialog()
    End Sub

    'The names each caller reads the list by
    Public ReadOnly Property mintTenpo_Max As Integer
        Get
            ' All five _Max properties and all five _SET properties return the same length and
            ' array. The name used by a caller does not choose the master; the constructor's
            ' master does.
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mintBumon_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mintSiire_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mintmaker_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mintKisetu_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtTENPO_SET As udt選択Data()
        Get
            Return mudtSET
        End Get
    End Property
    Public ReadOnly Property mudtBUMON_SET As udt選択Data()
        Get
            Return mudtSET
        End Get
    End Property
    Public ReadOnly Property mudtSiire_SET As udt選択Data()
        Get
            Return mudtSET
        End Get
    End Property
    Public ReadOnly Property mudtmaker_SET As udt選択Data()
        Get
            Return mudtSET
        End Get
    End Property
    Public ReadOnly Property mudtKISETU_SET As udt選択Data()
        Get
            Return mudtSET
        End Get
    End Property

End Class
