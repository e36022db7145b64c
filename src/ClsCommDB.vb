Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The common object: the initial settings, the database connection, the message table and the
''' output file choice shared by every form of the program.
''' </summary>
Public Class ClsCommDB

    ''' <summary>
    ''' mstrPATH is put in front of this, so it must be set before pfc共通開始 or psb共通終了 runs. Because
    ''' the relative part starts with a backslash, an empty mstrPATH makes the path start from the
    ''' root of the current drive.
    ''' </summary>
    Public Const INI_FILE As String = "\INI\初期設定.xml"

    ''' <summary>
    ''' Every member is a String, so the XmlSerializer reads and writes each one as element text. No
    ''' setting is converted to a number here; code that uses a setting has to convert it.
    ''' </summary>
    Public Structure XmlIni
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
    End Structure

    ''' <summary>
    ''' Folder prefix for INI_FILE. Both the read and the write of the settings build their path
    ''' from it.
    ''' </summary>
    Public mstrPATH As String = ""
    ''' <summary>
    ''' Filled by pfc共通開始 and written back whole by psb共通終了, so changes made between the two calls
    ''' are saved. Until a successful read, every member is Nothing.
    ''' </summary>
    Public Xml初期設定 As XmlIni
    ''' <summary>
    ''' pfcDBOpen replaces this object. The one created here has no connection string and is never
    ''' opened, so pfcGetSysdate and FncGET_MSG need pfcDBOpen to have succeeded first.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection

    ''' <summary>
    ''' Set by pfcGetSysdate as plain integers. The date is eight digits, yyyyMMdd. The time loses
    ''' its leading zero: 09:05:07 is stored as 90507.
    ''' </summary>
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    ''' <summary>
    ''' Holds the text of the last message FncGET_MSG found. A failed lookup leaves the previous
    ''' text in place.
    ''' </summary>
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer

    ''' <summary>
    ''' These five are inputs to pfcCSV_Write_Main: the dialog title, the start folder, the default
    ''' name, the filter, and the ending the chosen name must have. The ending is compared without
    ''' regard to case.
    ''' </summary>
    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    ''' <summary>
    ''' Set by pfcCSV_Write_Main and used as the target by pfcCSV_Write_Item. A cancel leaves the
    ''' previous name here.
    ''' </summary>
    Public mstrCSV_Write_File_Name As String = ""
    ''' <summary>0 chosen, 1 cancelled, 2 a name without the expected ending, 9 any other failure.</summary>
    Public mintCSV_Write_Status As Integer

    Private ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' One serializer instance serves both the read in pfc共通開始 and the write in psb共通終了.
    ''' </summary>
    Private ReadOnly serializer As New XmlSerializer(GetType(XmlIni))

    ''' <summary>Reads the initial settings under mstrPATH; False when missing or unreadable.</summary>
    Public Function pfc共通開始(ByVal objArg As Object) As Boolean
        ' A missing file or bad XML returns False. Deserialize throws before the assignment, so
        ' Xml初期設定 keeps its earlier values.
        Try
            Using sr As New StreamReader(mstrPATH & INI_FILE, Shift_JIS)
                Xml初期設定 = CType(serializer.Deserialize(sr), XmlIni)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes the initial settings back.</summary>
    Public Sub psb共通終了()
        ' False means no append: the file is rewritten from scratch. There is no Try here, so an
        ' I/O error goes up to the caller.
        Using sw As New StreamWriter(mstrPATH & INI_FILE, False, Shift_JIS)
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    ''' <summary>Opens the database named by the setting Xmlオラクル; False on failure.</summary>
    Public Function pfcDBOpen() As Boolean
        Try
            ' Xmlオラクル is used as-is as the Npgsql connection string. If Open fails, mcnnMate still
            ' holds the new, unopened connection.
            mcnnMate = New Npgsql.NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The database's current date (yyyyMMdd) and time (HHmmss).</summary>
    Public Sub pfcGetSysdate()
        ' Both values come from the database server's clock, not the local machine. to_char pads
        ' with zeros, and CInt turns that text into numbers.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
            Using rd = cmd.ExecuteReader()
                ' A SELECT with no FROM clause returns exactly one row, so the result of Read is
                ' not checked.
                rd.Read()
                mintSYSDATE = CInt(rd.GetString(0))
                mintSYSDATE_Time = CInt(rd.GetString(1))
            End Using
        End Using
    End Sub

    ''' <summary>True and the text in mstrMsg_1 when message intNo exists.</summary>
    Public Function FncGET_MSG(ByVal intNo As Integer, ByVal intNo2 As Integer) As Boolean
        Try
            ' ExecuteScalar gives Nothing when no row matches. A NULL msg comes back as DBNull;
            ' CStr throws on it, and the Catch turns that into False.
            Using cmd As New Npgsql.NpgsqlCommand("SELECT msg FROM message WHERE msgno = @no", mcnnMate)
                cmd.Parameters.AddWithValue("no", intNo)
                Dim objMsg As Object = cmd.ExecuteScalar()
                If objMsg Is Nothing Then Return False
                mstrMsg_1 = CStr(objMsg)
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Shows the save dialog and sets the chosen file, its folder and the status.</summary>
    Public Sub pfcCSV_Write_Main()
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                ' An existing file can be picked with no warning. Whether it is replaced or added
                ' to depends on blnAppend in the first pfcCSV_Write_Item call.
                dlg.OverwritePrompt = False
                ' Any result other than OK, including closing the dialog, counts as a cancel and
                ' gives status 1.
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Return
                End If
                mstrCSV_Write_File_Name = dlg.FileName
            End Using
            ' The check runs after the dialog has closed. With a check ending of ".CSV", the name
            ' "data.txt" gives status 2, but mstrCSV_Write_File_Name still holds that rejected
            ' name. An empty check ending matches every name.
            If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mintCSV_Write_Status = 2
                Return
            End If
            ' The chosen folder becomes the start folder the next time the dialog is shown.
            mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
            mintCSV_Write_Status = 0
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
    End Sub

    ''' <summary>Writes strData as a line of mstrCSV_Write_File_Name; blnAppend False replaces the file.</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' Each call opens and closes the file for a single line. Callers pass False on the
            ' first line to truncate the file, then True for the rest; with True, a file that does
            ' not exist is created.
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                sw.WriteLine(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
