' Lookup model for an appointment type with a description and an active flag. Its linked
' document-by-appointment rows start as an empty HashSet.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel
Imports System.Data.Entity


'For Telehealth phase4
Public Class ctApptType
    Inherits ModelBase
    Public Property Description As String
    Public Property IsActive As Boolean
    Public Overridable Property ctTeleHealthDocsByAppts As ICollection(Of ctTeleHealthDocsByAppt) = New HashSet(Of ctTeleHealthDocsByAppt)
End Class
