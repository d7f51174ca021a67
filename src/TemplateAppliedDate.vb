' Pairs an applied-template ID with a date; both are serialized data members.
Imports System.Runtime.Serialization

<DataContract>
Public Class TemplateAppliedDate
    Inherits ModelBase

    <DataMember>
    Public Property TemplateAppliedID As Integer

    <DataMember>
    Public Overridable Property AppliedDate As Date

End Class
