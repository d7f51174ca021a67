' Gathers a vendor monitoring visit's hours, operation, PDF form details, printable-document
' details and observations into one serializable data contract. It also supplies a filter that
' narrows VendorOperation queries by ID. All three Search overloads lead into the IQueryable one,
' which only adds a Where clause and leaves running the query to the caller.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<Serializable>
<DataContract>
Public Class VendorMonitoringVisitInformation
    <DataMember>
    Public Property VendorHoursOfOperations As IEnumerable(Of HoursOfOperation)

    <DataMember>
    Public Property VendorOperation As VendorOperation

    <DataMember>
    Public Property VendorPDFFormInfo As VendorPDFForms

    <DataMember>
    Public Property VendorPrintableDocs As VendorPrintableDocsSharedInfo

    <DataMember>
    Public Property MonitoringVisitObs As IEnumerable(Of VendorMonitoringVisitObservation)

End Class

<Serializable>
<DataContract>
Partial Public Class VendorOperationFilter
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)

    Public Function Search(ParamArray values As VendorOperation()) As IQueryable(Of VendorOperation)
        Return Search(CType(values, IEnumerable(Of VendorOperation)).AsSafeQueryable)
    End Function
    Public Function Search(values As IEnumerable(Of VendorOperation)) As IQueryable(Of VendorOperation)
        Return Search(values.AsSafeQueryable)
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of VendorOperation)) As IQueryable(Of VendorOperation)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of VendorOperation) = values
        ' When IDs is Nothing, no ID filter applies, but an empty collection keeps nothing. For
        ' example, IDs = {3, 7} keeps only operations whose ID is 3 or 7.
        If IDs IsNot Nothing Then
            ' Copied to a list once, so the predicate uses a fixed snapshot instead of enumerating
            ' IDs again each time the query runs.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        Return result
    End Function
End Class
