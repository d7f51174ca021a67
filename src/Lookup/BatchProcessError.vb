' Lookup type that adds no members of its own to LookupBase.
Imports Tormevo.Framework.Classes.DataClasses
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class BatchProcessError
        Inherits LookupBase
    End Class
End Namespace
