''' <summary>
''' Represents a sign-in account tied to a family. It exposes an IsActive flag that notifies
''' listeners through IsActiveChanged, and a Family fetched lazily from Cache on first read.
''' </summary>
Public Class TelehealthUser
    Inherits ModelBase
    Public Property FamilyID As Integer

    Public Property NCIDUserGUID As Guid?
    Public Property StartDate As DateTime
    Public Property EndDate As DateTime
    Public Property Status As Boolean
    Public Property LastLoginDateTime As DateTime
    Public Property UserName As String
    Public Property UserId As Integer?


    Private m_IsActive As Boolean

    ' Raised whenever IsActive is set.
    Public Event IsActiveChanged()

    ''' <summary>
    ''' Property accessor for basic m_IsActive scalar variable
    ''' </summary>
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            ' The event fires on every assignment, even when the value is unchanged.
            m_IsActive = value

            RaiseEvent IsActiveChanged()
        End Set
    End Property

    Private m_FamilyModel As Family


    Public ReadOnly Property FamilyModel As Family
        Get
            ' The Family is fetched once by FamilyID and then kept, so a later FamilyID change
            ' still returns the old Family. A Nothing result is retried on the next read.
            If m_FamilyModel Is Nothing Then
                m_FamilyModel = Cache.Retrieve(Of Family)(Me.FamilyID)
            End If
            Return m_FamilyModel
        End Get
    End Property

End Class
