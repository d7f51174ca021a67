' Serializable pairing of a duplicate-individual link with the status from validating that link.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DuplicateIndividualValidation
  <DataMember> Public Property ValidationStatus As DuplicateIndividualLinkValidationStatus
  <DataMember> Public Property RelatedLink As DuplicateIndividualLink
End Class
