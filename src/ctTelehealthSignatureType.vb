' Lookup model for a signature type's description and active flag. The telehealth signatures of
' that type start as an empty HashSet.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel
Imports System.Data.Entity

Public Class ctTelehealthSignatureType
    Inherits ModelBase

    Public Property Description As String
    Public Property IsActive As Boolean

    Public Overridable Property TelehealthSignatures As ICollection(Of TelehealthSignature) = New HashSet(Of TelehealthSignature)

End Class
