' Declares a serializable data-contract lookup type that adds nothing to LookupBase.
Imports Tormevo.Model.Lookup

<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class InventoryAuditDataSource
    Inherits LookupBase

End Class
