#If Not NoMap Then
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract, Serializable>
Partial Public Class VendorWicIDHistoryFilter
    <DataMember> Public Property IDs As IEnumerable(Of Integer)
    <DataMember> Public Property VendorIDs As IEnumerable(Of Integer)
    <DataMember> Public Property StartDate As Date?
    <DataMember> Public Property EndDate As Date?

    ''' <summary>
    ''' Both overloads wrap their input with AsSafeQueryable and pass it to the IQueryable
    ''' overload of Search.
    ''' </summary>
    Public Function Search(ParamArray values() As VendorWICIdHistory) As IQueryable(Of VendorWICIdHistory)
        Return Search(values.AsSafeQueryable)
    End Function
    Public Function Search(values As IEnumerable(Of VendorWICIdHistory)) As IQueryable(Of VendorWICIdHistory)
        Return Search(values.AsSafeQueryable)
    End Function

End Class
#End If
