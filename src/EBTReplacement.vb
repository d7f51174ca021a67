' Holds one EBT replacement as a serializable list of EBTReplacementDetail rows, with the list
' property left Overridable.
#Region " Imports "
Imports System.Runtime.Serialization

Imports Tormevo.DataSource.EntityModel
#End Region
Public Class EBTReplacement
    Inherits ModelBase

#Region " Public Properties "


    <DataMember()>
    Public Overridable Property EBTReplacementDetails() As List(Of EBTReplacementDetail)

#End Region


End Class
