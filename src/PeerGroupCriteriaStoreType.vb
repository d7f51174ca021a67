' Serializable link between a peer group criteria and a vendor store type, where the store type ID
' may be empty.
Imports System.Runtime.Serialization

<DataContract()>
Public Class PeerGroupCriteriaStoreType
    Inherits ModelBase

    <DataMember()> Property PeerGroupCriteriaID As Integer

    <DataMember()> Property VendorStoreTypeID As Integer?

End Class
