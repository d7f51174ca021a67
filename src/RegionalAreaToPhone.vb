' Joins a regional area to a phone with an active flag. Assigning a Phone copies its ID into
' PhoneID, and a differing PhoneID drops a Phone whose ID no longer matches.
Imports System.Runtime.Serialization

<Serializable>
<DataContract()>
Public Class RegionalAreaToPhone
    Inherits ModelBase

    Sub New()
        MyBase.New()
    End Sub
    <DataMember>
    Public Overridable Property RegionalAreaID As Integer

    <DataMember()>
    Public Overridable Property PhoneID As Integer
        Get
            Return Me.m_PhoneID
        End Get
        Set(value As Integer)
            ' An equal ID skips everything. For example, with a Phone of ID 2, setting PhoneID to
            ' 6 clears Phone and then stores 6.
            If Not Object.Equals(Me.m_PhoneID, value) Then
                If Me.Phone IsNot Nothing Then
                    If Not Object.Equals(Me.Phone.ID, value) Then Me.Phone = Nothing
                End If
                Me.m_PhoneID = value
            End If
        End Set
    End Property
    Friend m_PhoneID As Integer

    <DataMember()>
    Public Overridable Property IsActive() As Boolean

    <DataMember()>
    Public Overridable Property Phone As Phone
        Get
            Return Me.m_Phone
        End Get
        Set(value As Phone)
            If Not (Me.m_Phone Is value) Then
                Dim previousValue As Phone = Me.m_Phone
                Me.m_Phone = value
                FixupPhone(previousValue)
            End If
        End Set
    End Property
    Friend m_Phone As Phone

    ''' <summary>
    ''' Runs only when the reference changes. A non-null Phone pushes its ID through the PhoneID
    ''' setter, which keeps it because the IDs match.
    ''' </summary>
    Private Sub FixupPhone(previousValue As Phone)
        If Me.Phone IsNot Nothing Then
            If Not Object.Equals(Me.PhoneID, Me.Phone.ID) Then Me.PhoneID = Me.Phone.ID
        End If
    End Sub
End Class
