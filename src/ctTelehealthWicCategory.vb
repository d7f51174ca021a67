' Lookup model for a WIC category with full and short descriptions and an active flag. Its new
' family members start as an empty HashSet.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel
Imports System.Data.Entity

Public Class ctTelehealthWICCategory
    Inherits ModelBase

    Public Property Description As String
    Public Property ShortDescription As String
    Public Property IsActive As Boolean

    Public Overridable Property TelehealthNewFamilyMembers As ICollection(Of TelehealthNewFamilyMember) = New HashSet(Of TelehealthNewFamilyMember)

End Class
