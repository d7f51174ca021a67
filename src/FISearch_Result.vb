''' <summary>
''' Holds one row of a food instrument search, pairing the instrument's serial number, status and
''' issue, redemption, expiration and void dates with the individual's name, vendor details, any
''' exception, and paid and presentment amounts; most fields are nullable, so missing values stay
''' Nothing.
''' </summary>
Public Class FISearch_Result
    Public Property ID As Integer
    Public Property IndividualID As Nullable(Of Integer)
    Public Property FirstName As String
    Public Property LastName As String
    Public Property SerialNumber As Decimal
    Public Property Status As String
    Public Property VendorID As Nullable(Of Integer)
    Public Property VendorName As String
    Public Property VendorWICId As String
    Public Property IssuedDate As Nullable(Of Date)
    Public Property RedemptionDate As Nullable(Of Date)
    Public Property ExpirationDate As Nullable(Of Date)
    Public Property VoidDate As Nullable(Of Date)
    Public Property FoodInstrumentTypeID As Nullable(Of Integer)
    Public Property FIExceptionID As Nullable(Of Integer)
    Public Property CTFIExceptionID As Nullable(Of Integer)
    Public Property Exception As String
    Public Property PaidAmount As Nullable(Of Decimal)
    Public Property PresentmentAmount As Nullable(Of Decimal)
End Class
