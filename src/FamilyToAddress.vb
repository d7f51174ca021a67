' Links one family to one address by their IDs, with mailing and active flags; the Order values
' serialize Address before Family.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FamilyToAddress
    Inherits ModelBase

    <DataMember> Public Property FamilyID() As Integer
    <DataMember> Public Property AddressID() As Integer
    <DataMember> Public Property IsMailingAddress As Boolean
    <DataMember> Public Property IsActive As Boolean


    <DataMember(Order:=1)> Public Property Address() As Model.Address
    <DataMember(Order:=2)> Public Property Family() As Model.Family
End Class
