' Bundles three integer identifiers into a DataContract whose public fields are all DataMembers,
' so they serialize together; the constructor sets every field.
Imports System.Runtime.Serialization

<DataContract>
Public Class ReminderAlertTaskCriteria
    <DataMember> Public VendorID As Integer
    <DataMember> Public VendorRelatedID As Integer
    <DataMember> Public TaskTypeID As Integer

    Public Sub New(_VendorID As Integer, _VendorRelatedID As Integer, _TaskTypeID As Integer)
        VendorID = _VendorID
        VendorRelatedID = _VendorRelatedID
        TaskTypeID = _TaskTypeID
    End Sub
End Class
