' One entry of an HL7 code table: the table it belongs to, the coded value, its description and
' the HL7 version the entry applies to.
Option Explicit On
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Enums
Imports System.Runtime.Serialization
<Serializable()>
Public Class HL7Lookup
    Inherits ModelBase

#Region "Properties"
    <DataMember()>
    Public Property HL7TableID As Integer
    <DataMember()>
    Public Property HL7TableValue As String
    <DataMember()>
    Public Property Description As String
    <DataMember()>
    Public Property HL7Version As String

#End Region

End Class
