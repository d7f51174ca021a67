' Represents one clinic search result row that can be serialized in both binary and data contract
' form. Two shared methods fetch lists of these rows from data services: one by coordinates and a
' mile radius, the other by zip code and miles. CopyValuesTo copies every declared property onto
' another instance.
Imports System.Runtime.Serialization

''' <summary>
''' This class contians properties for clinic search.
''' Also it provides functinality to get list of clinic by passing zipcode and miles
''' </summary>
<Serializable()>
<DataContract()>
Partial Public Class ClinicSearch
    Inherits ModelBase

#Region "Properties"

    <DataMember()> Public Property ClinicID As Integer
    <DataMember()> Public Property ClinicName As String
    <DataMember()> Public Property ClinicHours As String
    <DataMember()> Public Property ClinicAddress As String
    <DataMember()> Public Property ClinicPhone As String
    <DataMember()> Public Property ClinicMiles As Decimal
    <DataMember()> Public Property AddressID As Integer
    <DataMember()> Public Property ClinicZipCode As String
    <DataMember()> Public Property IsClinicCheckedOut As Boolean

#End Region

#Region "Static Methods"

    ''' <summary>
    ''' All the work is delegated; this class does no distance filtering or sorting itself. Note
    ''' that it uses the care plan data service.
    ''' </summary>
    Public Shared Function GetListOfClinicsByProximity(ClinicLatitude As Decimal, ClinicLongitude As Decimal, Miles As Integer) As List(Of Model.ClinicSearch)
        Return DataServicesFactory.GetCarePlanDataService().
               GetListOfClinicsByProximity(ClinicLatitude, ClinicLongitude, Miles)
    End Function


    ''' <summary>
    ''' 'Get List of Clinics By Miles
    ''' </summary>
    ''' <param name="ZipCode">As String</param>
    ''' <param name="Miles">As Integer</param>
    Public Shared Function GetClinicsByMiles(ZipCode As String, Miles As Integer) As List(Of Model.ClinicSearch)

        ' Unlike the coordinate search, this one goes through the security data service.
        Return DataServicesFactory.GetSecurityDataservice().
               GetClinicsByMiles(ZipCode, Miles)

    End Function


#End Region

#Region "Public Method"

    ''' <summary>
    ''' Copies the nine declared properties and no inherited ModelBase members. Target must not be
    ''' Nothing, or the With block throws NullReferenceException; ByRef is not needed, since only
    ''' the object's properties change.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ClinicSearch)

        With Target

            .ClinicID = Me.ClinicID
            .ClinicName = Me.ClinicName
            .ClinicHours = Me.ClinicHours
            .ClinicAddress = Me.ClinicAddress
            .ClinicPhone = Me.ClinicPhone
            .ClinicMiles = Me.ClinicMiles
            .AddressID = Me.AddressID
            .ClinicZipCode = Me.ClinicZipCode
            .IsClinicCheckedOut = Me.IsClinicCheckedOut
        End With

    End Sub

#End Region

End Class
