''' <summary>
''' Not to be used: Reference of latest Model design.
''' </summary>
Public Class SampleValidatablePage
    Private m_Age As Integer
    Public Property FullName As String
    ''' <summary>
    ''' Stored as given, with no range check and no link to DateOfBirth.
    ''' </summary>
    Public Property Age As Integer
        Get
            Return m_Age
        End Get
        Set(value As Integer)
            m_Age = value
        End Set
    End Property
    Public Property DateOfBirth As Nullable(Of System.DateTime)

    Public Sub Save()
    End Sub
End Class
