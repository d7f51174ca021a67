' Represents a reconciliation exception for a presented food instrument. It pairs each presented
' value (type, vendor, amount, serial number) with an updated value and holds payment, rejection
' and status flags. The rejection reason is looked up lazily from the configuration lookups. All
' shared methods pass straight through to the redemption data service. Three targeted saves each
' write one corrected field plus a comment, and one method writes the whole exception. The Get
' methods search by food instrument, serial number, exception ID, row ID, completion status or
' date range.
Imports System.Collections.Generic
Imports System.Runtime.Serialization
<DataContract()>
Partial Public Class FoodInstrumentReconciliationException
    Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Overridable Property FoodInstrumentID As Integer?

    <DataMember()>
    Public Overridable Property ExceptionDate As Date

    <DataMember()>
    Public Overridable Property ctFIReconciliationExceptionID As Integer

    <DataMember()>
    Public Overridable Property PresentedFoodInstrumentTypeId As String

    'food instrument type id from CT
    <DataMember()>
    Public Overridable Property UpdatedFoodInstrumentTypeId As String

    <DataMember()>
    Public Overridable Property PresentedVendorWicId As String
    <DataMember()>
    Public Overridable Property UpdatedVendorWicId As String

    <DataMember()>
    Public Overridable Property PresentmentAmount As Decimal
    <DataMember()>
    Public Overridable Property UpdatedAmount As Decimal?

    <DataMember()>
    Public Overridable Property PresentedSerialNumber As String
    <DataMember()>
    Public Overridable Property UpdatedSerialNumber As String

    <DataMember()>
    Public Overridable Property PaidAmount As Decimal

    <DataMember()>
    Public Overridable Property lkFIRejectedReasonID As Integer?

    <DataMember()>
    Public Overridable Property AuthorizationComment As String

    <DataMember()>
    Public Overridable Property IsACHPayment As Boolean

    <DataMember()>
    Public Overridable Property IsReApplied As Boolean
    <DataMember()>
    Public Overridable Property IsCompleted As Boolean
    ''' <summary>
    ''' Used in CT to flag the row as an un-matched decision so that Finance does not manually update CT
    ''' </summary>
    <DataMember()>
    Public Overridable Property IsDismissed As Boolean?

    <DataMember()>
    Public Overridable Property PaidDate As DateTime

    Private m_FIRejectionReason As Lookup.FIRejectedReason
    ''' <summary>
    ''' Not marked as a DataMember and has no setter; its value is derived only from
    ''' lkFIRejectedReasonID.
    ''' </summary>
    Public ReadOnly Property FIRejectionReason As Lookup.FIRejectedReason
        Get
            ' With no reason ID the result is Nothing, even if a reason was cached earlier.
            If Not lkFIRejectedReasonID.HasValue Then
                Return Nothing
            End If

            ' Loaded once. Single throws when the configuration has no matching reason or has more
            ' than one, and a later change to another non-null ID keeps the cached reason.
            If m_FIRejectionReason Is Nothing AndAlso lkFIRejectedReasonID.HasValue Then
                ' Fill  from the Configuration Singleton
                m_FIRejectionReason = (From x In Configuration.Current.FIRejectedReasons Where x.ID = lkFIRejectedReasonID).Single
            End If
            Return m_FIRejectionReason
        End Get
    End Property

    ''' <summary>
    ''' Changes only the serial number, together with a comment, on the exception identified by
    ''' FIExceptionID.
    ''' </summary>
    Public Shared Sub SaveFoodInstrumentUpdatedSerialNumber(FIExceptionID As Integer, UpdatedSerialNr As String, Comments As String)
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        df.SaveFoodInstrumentUpdatedSerialNumber(FIExceptionID, UpdatedSerialNr, Comments)

    End Sub

    ''' <summary>
    ''' Unlike the other two targeted saves, this one also passes the IsDismissed flag through.
    ''' </summary>
    Public Shared Sub SaveFoodInstrumentUpdatedvendorID(FIExceptionID As Integer, UpdatedvendorID As String, Comments As String, IsDismissed As Boolean)
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        df.SaveFoodInstrumentUpdatedvendorID(FIExceptionID, UpdatedvendorID, Comments, IsDismissed)

    End Sub

    Public Shared Sub SaveFoodInstrumentUpdatedFITypeID(FIExceptionID As Integer, UpdatedFITypeID As String, Comments As String)
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        df.SaveFoodInstrumentUpdatedFITypeID(FIExceptionID, UpdatedFITypeID, Comments)

    End Sub
    ''' <summary>
    ''' Writes the whole object rather than a single corrected field.
    ''' </summary>
    Public Shared Sub UpdateFoodInstrumentReconciliationException(foodInstrumentReconciliationException As FoodInstrumentReconciliationException)
        Dim df As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        df.UpdateFoodInstrumentReconciliationException(foodInstrumentReconciliationException)

    End Sub

    ''' <summary>
    ''' Retrieves a list of FIException objects by foodInstrumentID
    ''' </summary>
    Public Shared Function GetFIReconciliationExceptionByFoodInstrumentID(FoodInstrumentID As Integer) As List(Of FoodInstrumentReconciliationException)
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetFIReconciliationExceptionByFoodInstrumentID(FoodInstrumentID)
    End Function
    ''' <summary>
    ''' The serial number is a Decimal here, while PresentedSerialNumber and UpdatedSerialNumber are
    ''' strings, so callers pass a numeric value.
    ''' </summary>
    Public Shared Function GetFIReconciliationExceptionBySerialNumber(SerialNumber As Decimal) As List(Of FoodInstrumentReconciliationException)
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetFIReconciliationExceptionsBySerialNumber(SerialNumber)
    End Function

    ''' <summary>
    ''' Returns a list even though it searches by a single ctFIReconciliationExceptionID.
    ''' </summary>
    Public Shared Function GetFIReconciliationExceptionByctfiReconciliationExceptionID(ctfiReconciliationExceptionID As Integer) As List(Of FoodInstrumentReconciliationException)
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetFIReconciliationExceptionByctFIReconciliationExceptionID(ctfiReconciliationExceptionID)
    End Function
    Public Shared Function GetFoodInstrumentReconciliationExceptionbyId(id As Integer) As FoodInstrumentReconciliationException
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetFoodInstrumentReconciliationExceptionbyId(id)
    End Function


    'Retrieves all the ctFoodInstrumentReconciliationException data
    Public Shared Function GetAllFIReconciliationExceptions() As List(Of FoodInstrumentReconciliationException)
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetAllFIReconciliationExceptions()
    End Function


    ''' <summary>
    ''' Pass True to get completed exceptions and False to get open ones, matching IsCompleted.
    ''' </summary>
    Public Shared Function GetAllFIReconciliationExceptionsbyIsCompletedStatus(IsCompleted As Boolean) As List(Of FoodInstrumentReconciliationException)
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetAllFIReconciliationExceptionsbyIsCompletedStatus(IsCompleted)
    End Function

    ''' <summary>
    ''' Despite the name, this returns a count rather than exceptions for the range from startDate
    ''' to endDate.
    ''' </summary>
    Public Shared Function GetFIReconciliationExceptionByExceptionDate(startDate As Date, endDate As Date) As Integer
        Dim rms As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService
        Return rms.GetFIReconciliationExceptionCountByExceptionDate(startDate, endDate)
    End Function

End Class
