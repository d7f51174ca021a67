' Links a clinic room to a navigation page by their integer IDs, as a data contract inheriting
' ModelBase, with no behavior beyond storing the two values.
Imports System.Runtime.Serialization
Imports System.ServiceModel
<DataContract()> _
Public Class ClinicRoomToNavPage
    Inherits ModelBase

    Private _ClinicRoomID As Integer
    <DataMember()> _
    Public Property ClinicRoomID As Integer
        Get
            Return _ClinicRoomID
        End Get

        Set(value As Integer)
            _ClinicRoomID = value
        End Set
    End Property

    Private _NavPageID As Integer
    <DataMember()> _
    Public Property NavPageID As Integer
        Get
            Return _NavPageID
        End Get

        Set(value As Integer)
            _NavPageID = value
        End Set
    End Property

End Class
