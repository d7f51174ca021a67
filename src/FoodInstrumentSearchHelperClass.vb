' Carries one row of food instrument search results: participant, vendor, dates, exception, serial
' number and amounts. Two setters do more than store a value. PresentedSerialNumber also fills the
' numeric SerialNumber when its text is numeric, and FoodInstrumentID mirrors itself into the
' inherited ID, using 0 when it is empty. The Alternate properties, IsExceptionCompleted,
' PresentedSerialNumber and FoodInstrumentID lack DataMember, so under the DataContract they are
' not serialized.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class FoodInstrumentSearchHelperClass
    Inherits ModelBase

#Region " Public Properties "

    Public Property AlternateVendorNumber As String

    Public Property AlternateVendorName As String

    Public Property AlternateFoodInstrumentTypeID As String

    <DataMember()> Public Property LastName As String

    <DataMember()> Public Property FirstName As String

    <DataMember()> Public Property FamilyID As Int32?

    <DataMember()> Public Property VendorNumber As String

    <DataMember()> Public Property VendorName As String

    <DataMember()> Public Property VendorID As Int32?

    <DataMember()> Public Property IssuedDate As DateTime?

    <DataMember()> Public Property ExpirationDate As DateTime?

    <DataMember()> Public Property FIVendorRedemptionDate As DateTime?

    <DataMember()> Public Property FIVoidDate As DateTime?

    <DataMember()> Public Property FIExceptionID As Integer

    <DataMember()> Public Property ctFIExceptionID As Int32?

    Public Property IsExceptionCompleted As Boolean

    Private m_PresentedSerialNumber As String
    ''' <summary>
    ''' The text is kept exactly as presented. Only numeric text updates SerialNumber: "12345" sets
    ''' it to 12345, while "12A45" leaves SerialNumber at its previous value.
    ''' </summary>
    Public Property PresentedSerialNumber As String
        Set(value As String)
            m_PresentedSerialNumber = value
            If (IsNumeric(m_PresentedSerialNumber)) Then
                Me.SerialNumber = CDec(m_PresentedSerialNumber)
            End If
        End Set
        Get
            Return m_PresentedSerialNumber
        End Get
    End Property

    <DataMember()> Public Property SerialNumber As Decimal

    <DataMember()> Public Property PresentmentAmount As Decimal?

    <DataMember()> Public Property PaidAmount As Decimal?

    <DataMember()> Public Property FoodInstrumentTypeID As Int32?

    <DataMember()> Public Property PeerGroupID As Int32?

    <DataMember()> Public Property ClinicID As Int32?

    <DataMember()> Public Property ctFICreationStatusID As Int32?

    Private m_FoodInstrumentID As Integer?
    ''' <summary>
    ''' Setting this keeps the inherited ID in step: 42 sets ID to 42, and Nothing sets ID to 0.
    ''' Setting ID directly does not change this property.
    ''' </summary>
    Public Property FoodInstrumentID As Integer?
        Set(ByVal value As Integer?)
            m_FoodInstrumentID = value
            If (value.HasValue) Then
                Me.ID = value.Value()
            Else
                Me.ID = 0
            End If
        End Set
        Get
            Return m_FoodInstrumentID
        End Get
    End Property
    ''' <summary>
    '''  Gets or sets a value representing the Food Instrument's MockParticipantID.
    ''' </summary>
    ''' <returns>A Integer value.</returns>
    <DataMember()> Public Property MockParticipantID As System.Nullable(Of Integer)



#End Region

End Class
