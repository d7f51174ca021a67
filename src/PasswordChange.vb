<System.Runtime.Serialization.DataContract()> _
    Partial Public Class PasswordChange
        Inherits ModelBase

        ''' <summary>
        ''' The setter stores the string exactly as given, and as a DataMember it is serialized
        ''' along with the rest of the object.
        ''' </summary>
        Private m_Password As String
        <System.Runtime.Serialization.DataMember()> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal value As String)
                m_Password = value
            End Set
        End Property

        ''' <summary>
        ''' Date is not nullable here, so an unset value is Date's default rather than Nothing.
        ''' </summary>
        Private m_ChangedDate As Date
        <System.Runtime.Serialization.DataMember()> _
        Public Property ChangedDate() As Date
            Get
                Return m_ChangedDate
            End Get
            Set(ByVal value As Date)
                m_ChangedDate = value
            End Set
        End Property

        ''' <summary>
        ''' AppUser and AppUserID are both DataMembers, so both are serialized, and each one's
        ''' setter runs when its value is read back in.
        ''' </summary>
        Private m_AppUser As AppUser
        <System.Runtime.Serialization.DataMember()> _
         Public Property AppUser() As AppUser
            Get
                Return m_AppUser
            End Get
            Set(ByVal value As AppUser)
                m_AppUser = value
                ' Assigning Nothing leaves the previous AppUserID in place.
                If Not (m_AppUser Is Nothing) Then
                    ' Only a non-Nothing user updates the ID. Setting AppUserID afterwards can
                    ' still make the two disagree.
                    m_AppUserID = m_AppUser.ID
                End If

            End Set
        End Property
        Private m_AppUserID As Integer
        ''' <summary>
        ''' AppUserID can also be set on its own, so it is not guaranteed to match AppUser.ID.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
     Public Property AppUserID() As Integer
            Get
                Return m_AppUserID
            End Get
            Set(ByVal value As Integer)
                m_AppUserID = value
            End Set
        End Property
    End Class
