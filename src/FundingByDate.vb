Imports System.Runtime.Serialization

''' <summary>
''' EndDate is the last funded date, so a one-day period has StartDate equal to EndDate. Nothing
''' here checks that StartDate is not after EndDate, or that periods do not overlap.
''' </summary>
<DataContract>
Public Class FundingByDate
    ''' <summary>
    ''' Gets or sets the start date. The start date indicates the start of a series of dates for which there is funding.
    ''' </summary>
    ''' <value>
    ''' A date value indicating the start date.
    ''' </value>
    <DataMember>
    Public Property StartDate As DateTime

    ''' <summary>
    ''' Gets or sets the end date. The end date indicates the last date within a series of dates for which there is funding.
    ''' </summary>
    ''' <value>
    ''' A date value indicating the end date.
    ''' </value>
    <DataMember>
    Public Property EndDate As DateTime

    ''' <summary>
    ''' Gets or sets the amount of funding.
    ''' </summary>
    ''' <value>
    ''' A decimal value indicating funding.
    ''' </value>
    <DataMember>
    Public Property Funding As Decimal
End Class
