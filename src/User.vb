Imports System.Runtime.Serialization

''' <summary>
''' A user record from the ASPNET database (at the moment)
''' </summary>
<DataContract()>
Public Class User
    Inherits ModelBase
    ''' <summary>
    '''  The login name of the employee
    ''' </summary>
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal Value As String)
            m_UserName = Value
        End Set
    End Property

    ''' <summary>
    ''' UserName has no DataMember, so this class's own value is not carried when the record is
    ''' serialized under its data contract.
    ''' </summary>
    Private m_UserName As String

End Class
