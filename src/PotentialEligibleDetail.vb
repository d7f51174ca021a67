Imports System.Runtime.Serialization

''' <summary>
''' One population count within a data set. Only the reference for the set's unit level is
''' guaranteed to be filled on import; the other IDs may be null.
''' </summary>
<DataContract()>
Public Class PotentialEligibleDetail
    Inherits ModelBase


    ''' <summary>
    ''' ID of the PotentialEligible
    ''' </summary>
    <DataMember()> Public Property PotentialEligibleID As Integer

    ''' <summary>
    ''' ID of WIC Category LookupTable
    ''' </summary>
    <DataMember()> Public Property WICCategoryID As Integer?

    ''' <summary>
    ''' Count of the PotentialEligible
    ''' </summary>
    <DataMember()> Public Property Count As Integer

    ''' <summary>
    ''' ID of the State
    ''' </summary>
    <DataMember()> Public Property StateID As Integer?

    ''' <summary>
    ''' ID of the StateAgency
    ''' </summary>
    <DataMember()> Public Property StateAgencyID As Integer?
    ''' <summary>
    ''' ID of the LocalAgency
    ''' </summary>
    <DataMember()> Public Property LocalAgencyID As Integer?
    ''' <summary>
    '''ID of the County
    ''' </summary>
    <DataMember()> Public Property CountyID As Integer?
    ''' <summary>
    '''ID of the Clinic
    ''' </summary>
    <DataMember()> Public Property ClinicID As Integer?
    ''' <summary>
    ''' Zipcode
    ''' </summary>
    <DataMember()> Public Property ZipCodeID As Integer?
    ''' <summary>
    ''' Zipcode plus4
    ''' </summary>
    <DataMember()> Public Property ZipCodePlus4 As String
    ''' <summary>
    '''ZCTA
    ''' </summary>
    <DataMember()> Public Property ZCTA As String
    ''' <summary>
    ''' census tract
    ''' </summary>
    <DataMember()> Public Property CensusTract As Decimal?

    ''' <summary>
    ''' countyfips
    ''' </summary>
    <DataMember()> Public Property CountyFipsCode As String
    ''' <summary>
    '''Zipcode
    ''' </summary>
    <DataMember()> Public Property ZipCode As String

    ''' <summary>
    ''' Count of the PotentialEligible with ID
    ''' </summary>
    ''' <param name="PotentialEligibleID"></param>
    Public Shared Function GetPotentialEligibleDetailCount(PotentialEligibleID As Integer) As Integer
        ' Returns the number of detail rows stored for the given data set.
        Return DataServicesFactory.GetFinanceDataService().GetPotentialEligibleDetailCount(PotentialEligibleID)
    End Function

    ''' <summary>
    ''' All the PotentialEligible with ID
    ''' </summary>
    ''' <param name="PotentialEligibleID"></param>
    Public Shared Function GetPotentialEligibleDetails(PotentialEligibleID As Integer) As List(Of PotentialEligibleDetail)
        ' Loads every detail row of the given data set in one call.
        Return DataServicesFactory.GetFinanceDataService().GetPotentialEligibleDetails(PotentialEligibleID)
    End Function

    ''' <summary>
    ''' save Potential Eligible details file
    ''' </summary>
    ''' <param name="details"></param>
    ''' <returns>IDs of the saved details</returns>
    ''' <remarks>caller should also handle unexpected exceptions</remarks>
    Public Shared Function SaveDetails(details As List(Of PotentialEligibleDetail)) As List(Of Integer)
        ' Saves rows apart from the header Save. The returned IDs come from the service.
        Return DataServicesFactory.GetFinanceDataService().SavePotentialEligibleDetails(details)
    End Function

    ''' <summary>
    ''' Gets count based on level type selection
    ''' </summary>
    ''' <param name="SelectedLevelTypeID"></param>
    ''' <param name="SelectedLevelTypeValue"></param>
    ''' <param name="EligibledataSet"></param>
    Public Shared Function GetPotentialEligibleDetailCountByLevelType(SelectedLevelTypeID As Integer, SelectedLevelTypeValue As Integer, EligibledataSet As Integer) As Integer
        ' The level type ID, the value at that level and the data set ID are passed to the
        ' service unchanged.
        Return DataServicesFactory.GetFinanceDataService().GetPotentialEligibleDetailCountByLevelType(SelectedLevelTypeID, SelectedLevelTypeValue, EligibledataSet)
    End Function

    ''' <summary>
    ''' Gets the count for the given filters.
    ''' </summary>
    ''' <param name="filter"></param>
    Public Shared Function GetRecordCount(filter As PotentialEligibleDetailFilter) As Integer
        ' Uses the same filter type as GetPage, so a record count and the pages built from it
        ' come from matching filters.
        Return DataServicesFactory.GetFinanceDataService.GetPotentialEligibleDetailsRecordCount(filter)
    End Function

    ''' <summary>
    ''' startRecord, recordCount, sort fields and filter are passed unchanged to the service,
    ''' which does the paging.
    ''' </summary>
    Public Shared Function GetPage(startRecord As Integer, recordCount As Integer, sortFields As System.Collections.Generic.List(Of SortDescription), filter As PotentialEligibleDetailFilter) As List(Of PotentialEligibleDetail)
        Return DataServicesFactory.GetFinanceDataService.GetPotentialEligibleDetailsPage(startRecord, recordCount, sortFields, filter)
    End Function
End Class
