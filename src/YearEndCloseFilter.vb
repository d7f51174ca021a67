' Serializable filter bounding a range by starting and ending month and year, held as plain
' integers.
Imports System.Runtime.Serialization

<DataContract()>
Public Class YearEndCloseFilter

    <DataMember()>
    Public Property FromMonth As Integer

    <DataMember()>
    Public Property ToMonth As Integer

    <DataMember()>
    Public Property FromYear As Integer

    <DataMember()>
    Public Property ToYear As Integer

End Class
