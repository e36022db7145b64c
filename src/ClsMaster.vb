''' <summary>
''' A master object: the connection and the common object the host hands it.
''' </summary>
Public Class ClsMasterBase
    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mobjcommDB As ClsCommDB
End Class

''' <summary>
''' A code and name master (store, department, staff, maker, name master, supplier, season): the
''' one way the program reads such a table.
''' </summary>
Public Class ClsMaster
    Inherits ClsMasterBase

    Private ReadOnly mstrTable As String

    Public Sub New(ByVal strTable As String)
        mstrTable = strTable
    End Sub

    ''' <summary>Every row, cd and name, in code order.</summary>
    Public Function Fnc一覧取得() As DataTable
        Dim dtb As New DataTable
        Using da As New Npgsql.NpgsqlDataAdapter("SELECT cd, name FROM " & mstrTable & " ORDER BY cd", mcnnMate)
            da.Fill(dtb)
        End Using
        Return dtb
    End Function

    ''' <summary>The name of a code; "" when the code has no row.</summary>
    Public Function Fnc名称取得(ByVal lngCd As Long) As String
        Using cmd As New Npgsql.NpgsqlCommand("SELECT name FROM " & mstrTable & " WHERE cd = @cd", mcnnMate)
            cmd.Parameters.AddWithValue("cd", lngCd)
            Dim objName As Object = cmd.ExecuteScalar()
            If objName Is Nothing OrElse IsDBNull(objName) Then Return ""
            Return CStr(objName)
        End Using
    End Function

End Class

''' <summary>The system master: company, period start month and closing day.</summary>
Public Class ClsSystm

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public mcnnMate As Npgsql.NpgsqlConnection
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        mudtSYSTM(0) = New udtSYSTM
    End Sub

    ''' <summary>Reads the row of mudtSYSTM(0).mintKAISYA; False when it has none.</summary>
    Public Function fncシステム_get() As Boolean
        Using cmd As New Npgsql.NpgsqlCommand("SELECT hajime, sime FROM system WHERE kaisya = @kaisya", mcnnMate)
            cmd.Parameters.AddWithValue("kaisya", mudtSYSTM(0).mintKAISYA)
            Using rd = cmd.ExecuteReader()
                If Not rd.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = rd.GetInt32(0)
                mudtSYSTM(0).mintSIME = rd.GetInt32(1)
                Return True
            End Using
        End Using
    End Function

End Class

''' <summary>Date ranges: the day count of a period and the closing month of a date.</summary>
Public Class Cls日付管理

    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mint通算日数 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    Private Shared Function FncDate(ByVal intDate As Integer) As Date
        Return Date.ParseExact(CStr(intDate), "yyyyMMdd", Nothing)
    End Function

    ''' <summary>mint通算日数: the days from mintStartDate to mintEndDate, both counted.</summary>
    Public Sub Fnc日付範囲取得()
        mint通算日数 = CInt((FncDate(mintEndDate) - FncDate(mintStartDate)).TotalDays) + 1
    End Sub

    ''' <summary>
    ''' mintStart月日付 to mintEnd月日付: the closing month that holds mintStartDate. A closing day of
    ''' 0 or at least 28 closes at month end.
    ''' </summary>
    Public Sub Fnc年月範囲取得()
        Dim datBase As Date = FncDate(mintStartDate)
        Dim datEnd As Date
        If mint締日 = 0 OrElse mint締日 >= 28 Then
            datEnd = New Date(datBase.Year, datBase.Month, 1).AddMonths(1).AddDays(-1)
        ElseIf datBase.Day <= mint締日 Then
            datEnd = New Date(datBase.Year, datBase.Month, mint締日)
        Else
            datEnd = New Date(datBase.Year, datBase.Month, mint締日).AddMonths(1)
        End If
        Dim datStart As Date = datEnd.AddDays(1).AddMonths(-1)
        mintStart月日付 = CInt(datStart.ToString("yyyyMMdd"))
        mintEnd月日付 = CInt(datEnd.ToString("yyyyMMdd"))
    End Sub

End Class

''' <summary>The master lookup form; the host hands it the connection.</summary>
Public Class FrmMs_Get
    Inherits Form
    Public mcnnMate As Npgsql.NpgsqlConnection
End Class
