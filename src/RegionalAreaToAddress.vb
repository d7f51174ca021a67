' Joins a regional area to an address with mailing and active flags. IDs and objects are plain
' auto-properties, with no syncing between them.
Imports System.Runtime.Serialization

<Serializable>
<DataContract>
Public Class RegionalAreaToAddress
    Inherits ModelBase
    Sub New()
        MyBase.New()
    End Sub

    <DataMember>
    Public Property RegionalAreaID As Integer
    <DataMember>
    Public Property AddressID As Integer

    <DataMember>
    Public Property IsMailingAddress As Boolean


    <DataMember>
    Public Property IsActive As Boolean



#Region "Mapped Object Properties"

    ''' <summary>
    ''' Address is a data member but RegionalArea is not, so only the address object is carried in
    ''' serialized data.
    ''' </summary>
    <DataMember()>
    Public Property Address As Address

    ''' <summary>
    ''' Indicate the region to which the address belongs
    ''' </summary>
    Public Property RegionalArea As RegionalArea

#End Region

End Class
