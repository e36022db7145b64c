' Stand-in for the DataDynamics.ActiveReports report engine: the report controls and sections.
' Only what RptSK5108_Out and the print form use. Units are inches, font sizes points.

Public Enum SummaryType
    None
    SubTotal
    PageCount
End Enum

Public Enum SummaryRunning
    None
    Group
    All
End Enum

''' <summary>A control of a section: where it stands, what it shows and the field it is bound to.</summary>
Public MustInherit Class ARControl
    Public Name As String = ""
    Public Left As Single
    Public Top As Single
    Public Width As Single
    Public Height As Single
    Public Visible As Boolean = True
    Public Text As String = ""
    Public DataField As String = ""
    Public FontSize As Single = 9
    Public Bold As Boolean
    Public Alignment As StringAlignment = StringAlignment.Near
End Class

Public Class Label
    Inherits ARControl
End Class

Public Class TextBox
    Inherits ARControl
    Public OutputFormat As String = ""
    Public SummaryType As SummaryType = SummaryType.None
    Public SummaryGroup As String = ""
    Public SummaryRunning As SummaryRunning = SummaryRunning.None
    Friend Sum As Decimal
End Class

''' <summary>A line from (Left, Top) to (Left + Width, Top + Height).</summary>
Public Class Line
    Inherits ARControl
End Class

''' <summary>A band of the report; Format is raised each time it is laid on a page.</summary>
Public MustInherit Class Section
    Public Name As String = ""
    Public Height As Single
    Public BackColor As Color = Color.Transparent
    Public ReadOnly Controls As New List(Of ARControl)
    Public Event Format As EventHandler
    Friend ReadOnly Bookmarks As New List(Of String)

    Friend Sub RaiseFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub

    Public Sub AddBookmark(ByVal strLabel As String)
        Bookmarks.Add(strLabel)
    End Sub
End Class

Public Class PageHeader
    Inherits Section
End Class

Public Class PageFooter
    Inherits Section
End Class

Public Class Detail
    Inherits Section
End Class

''' <summary>A new group starts when the value of DataField changes.</summary>
Public Class GroupHeader
    Inherits Section
    Public DataField As String = ""
End Class

Public Class GroupFooter
    Inherits Section
End Class

Public Class SectionCollection
    Inherits List(Of Section)

    Default Public Overloads ReadOnly Property Item(ByVal strName As String) As Section
        Get
            Return Find(Function(s) s.Name = strName)
        End Get
    End Property
End Class

Public Class Field
    Public Name As String
    Public Value As Object
End Class

Public Class FieldCollection
    Private ReadOnly mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

    Public Sub Add(ByVal strName As String)
        If Not mdic.ContainsKey(strName) Then mdic.Add(strName, New Field With {.Name = strName})
    End Sub

    Default Public ReadOnly Property Item(ByVal strName As String) As Field
        Get
            Return mdic(strName)
        End Get
    End Property

    Friend Function Snapshot() As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each f In mdic.Values
            dic(f.Name) = f.Value
        Next
        Return dic
    End Function
End Class
