''' <summary>
''' Holds one investigator's details and keeps PhoneID and the Phone object in step. Setting Phone
''' copies its ID into PhoneID, while setting PhoneID to a value that differs from the current
''' Phone's ID drops that Phone. Both setters ignore assignments of the value already held, so the
''' two cannot keep triggering each other.
''' </summary>
Public Class InvestigationPerson : Inherits ModelBase

#Region "Properties"

    Public Property VendorID As Nullable(Of Integer)
    Public Property AppUserID As Integer
    Public Property PhoneID As Integer
        Get
            Return m_PhoneID
        End Get
        Set(ByVal value As Integer)
            If Object.Equals(m_PhoneID, value) = False Then
                If Me.Phone IsNot Nothing AndAlso Object.Equals(Me.Phone.ID, value) = False Then
                    Me.Phone = Nothing
                End If
                m_PhoneID = value
            End If
        End Set
    End Property
    Private m_PhoneID As Integer
    Public Property Title As String
    Public Property Phone As Phone
        Get
            Return m_Phone
        End Get
        Set(ByVal value As Phone)
            If Not (m_Phone Is value) Then
                Dim previousValue As Phone = m_Phone
                m_Phone = value
                FixupPhone(previousValue)
            End If
        End Set
    End Property
    Private m_Phone As Phone
    Public Property FullName As String

    Private Sub FixupPhone(ByVal previousValue As Phone)
        If Me.Phone IsNot Nothing Then
            If Not Object.Equals(PhoneID, Me.Phone.ID) Then
                PhoneID = Phone.ID
            End If
        End If
    End Sub

    Public Event OnSelectionChanged(sender As Object, e As EventArgs)

#End Region

#Region "Methods"
#End Region

End Class
