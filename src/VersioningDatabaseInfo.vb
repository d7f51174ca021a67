' Declares a serializable data-contract model type that adds no members of its own to ModelBase.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class VersioningDatabaseInfo
    Inherits ModelBase

End Class
