' Narrows a query of VendorWICIdHistory entries to those matching whichever criteria are set. The
' array and enumerable overloads wrap their input with AsSafeQueryable and forward it to the
' IQueryable overload. That overload chains one Where per criterion that is set, so unset criteria
' filter nothing out.
#If Not NoMap Then
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract, Serializable>
Partial Public Class VendorWicIDHistoryFilter
    <DataMember> Public Property IDs As IEnumerable(Of Integer)
    <DataMember> Public Property VendorIDs As IEnumerable(Of Integer)
    <DataMember> Public Property StartDate As Date?
    <DataMember> Public Property EndDate As Date?

    Public Function Search(ParamArray values() As VendorWICIdHistory) As IQueryable(Of VendorWICIdHistory)
        Return Search(values.AsSafeQueryable)
    End Function
    Public Function Search(values As IEnumerable(Of VendorWICIdHistory)) As IQueryable(Of VendorWICIdHistory)
        Return Search(values.AsSafeQueryable)
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing. StartDate and EndDate
    ''' keep the entries in effect at some time between them.
    ''' </summary>
    Public Function Search(values As IQueryable(Of VendorWICIdHistory)) As IQueryable(Of VendorWICIdHistory)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of VendorWICIdHistory) = values
        If IDs IsNot Nothing Then
            ' The IDs are copied to a list once so the predicate captures fixed values. A list
            ' that is empty rather than Nothing keeps no entries.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If VendorIDs IsNot Nothing Then
            Dim vendorIDList As List(Of Integer) = VendorIDs.ToList()
            result = result.Where(Function(a) vendorIDList.Contains(a.VendorID))
        End If
        If StartDate.HasValue Then
            Dim startDateValue = StartDate.Value
            ' An entry with no EndDate is still open and is always kept. An entry ending on
            ' StartDate is kept; one ending the day before is dropped.
            result = result.Where(Function(a) Not a.EndDate.HasValue OrElse a.EndDate.Value >= startDateValue)
        End If
        If EndDate.HasValue Then
            Dim endDateValue = EndDate.Value
            result = result.Where(Function(a) a.StartDate <= endDateValue)
        End If
        Return result
    End Function

End Class
#End If
