' Stand-in for the DataDynamics ActiveReports engine (a commercial renderer that is not served).
' SKELETON: only declarations so far; issue 5 completes it.
Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Class ARControl
        Public Name As String
        Public Property Visible As Boolean = True
        Public Property Left As Single
    End Class

    Public Class Label
        Inherits ARControl
        Public Property Text As String
    End Class

    Public Class TextBox
        Inherits ARControl
        Public Property Text As String
        Public Property SummaryRunning As SummaryRunning
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String
        Public Property Visible As Boolean = True
        Public Property BackColor As Color
        Public ReadOnly Controls As New List(Of ARControl)
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public Sub AddBookmark(ByVal strText As String)
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public ReadOnly Fields As New FieldCollection
        Private ReadOnly mdicSections As New Dictionary(Of String, Section)

        Public ReadOnly Property Sections(ByVal strName As String) As Section
            Get
                Return mdicSections(strName)
            End Get
        End Property

        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
        End Sub
    End Class

End Namespace
