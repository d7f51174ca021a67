''' <summary>
''' Holds one participant's values for display in a search grid: name, WIC ID, family ID, age,
''' status, birth, gender and certification. Each property only reads and writes its own private
''' backing field, with no validation, conversion or change notification. Birth is kept as text
''' exactly as assigned, and Age is a Byte limited to 0 through 255. The empty constructor leaves
''' every string property Nothing and Age at 0 until values are assigned. Fields inherited from
''' ModelBase are not set here.
''' </summary>
Public Class Participant
    Inherits ModelBase
    Public Sub New()
    End Sub
    ' The name to show in the grid
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property
    Dim _name As String

    ' The WIC ID entered by the user
    Public Property WicID As String
        Get
            Return _wicid
        End Get
        Set(value As String)
            _wicid = value
        End Set
    End Property
    Dim _wicid As String

    ' Family ID
    Public Property FamilyID As String
        Get
            Return _familyid
        End Get
        Set(value As String)
            _familyid = value
        End Set
    End Property
    Dim _familyid As String

    Public Property Age As Byte
        Get
            Return _age
        End Get
        Set(value As Byte)
            _age = value
        End Set
    End Property
    Dim _age As Byte

    ' The status to show in the grid
    Public Property Status As String
        Get
            Return _status
        End Get
        Set(value As String)
            _status = value
        End Set
    End Property
    Dim _status As String

    Public Property Birth As String
        Get
            Return _birth
        End Get
        Set(value As String)
            _birth = value
        End Set
    End Property
    Dim _birth As String

    Public Property Gender As String
        Get
            Return _gender
        End Get
        Set(value As String)
            _gender = value
        End Set
    End Property
    Dim _gender As String

    ' The Certification for searched collection grid
    Public Property Certification As String
        Get
            Return _certification
        End Get
        Set(value As String)
            _certification = value
        End Set
    End Property
    Dim _certification As String

End Class
