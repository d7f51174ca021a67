''' <summary>
''' Holds one food instrument record and its detail lines as plain serializable data with no
''' behavior. Most members are Nullable, so a missing date, amount or reference stays Nothing rather
''' than defaulting to zero; ID, SerialNumber, ctFICreationStatusID and IsExcludedFromNTE are the
''' only non-nullable ones.
''' </summary>
<Serializable()>
Public Class FoodInstrumentHelper
    Public Property ID As Integer
    Public Property SerialNumber As Decimal
    Public Property IssuedDate As Nullable(Of DateTime)
    Public Property PrintDate As Nullable(Of DateTime)
    Public Property FirstUseDate As Nullable(Of DateTime)
    Public Property LastUseDate As Nullable(Of DateTime)
    Public Property ObligationAmount As Nullable(Of Decimal)
    Public Property PresentmentAmount As Nullable(Of Decimal)
    Public Property PaidAmount As Nullable(Of Decimal)
    Public Property ExpirationDate As Nullable(Of DateTime)
    Public Property VendorID As Nullable(Of Integer)
    Public Property PeerGroupID As Nullable(Of Integer)
    Public Property FoodInstrumentTypeID As Nullable(Of Integer)
    Public Property FamilyID As Nullable(Of Integer)
    Public Property ClinicID As Nullable(Of Integer)
    Public Property CommentThreadID As Nullable(Of Integer)
    Public Property ctFICreationStatusID As Integer
    Public Property ManualTemplateID As Nullable(Of Integer)
    Public Property SignatureID As Nullable(Of Integer)
    Public Property IsSenttoBank As Nullable(Of Boolean)
    Public Property PaidDate As Nullable(Of DateTime)
    Public Property IsExcludedFromNTE As Boolean
    Public Property MockParticipantID As Nullable(Of Integer)
    Public Property StatusatRedemption As Nullable(Of Integer)
    ''' <summary>
    ''' This list is not created here, so it is Nothing until a caller assigns one. Serializing this
    ''' class also requires FoodInstrumentDetailHelper to be marked Serializable, because the list's
    ''' items are part of the object graph.
    ''' </summary>
    Public Property FoodInstrumentDetails As List(Of FoodInstrumentDetailHelper)

End Class

<Serializable()>
Public Class FoodInstrumentDetailHelper
    ''' <summary>
    ''' These are public fields rather than properties, and IsOrOptionSelected is the only one that
    ''' can hold Nothing.
    ''' </summary>
    Public Quantity As Decimal
    Public FoodSubCategoryID As Integer
    Public FoodInstrumentID As Integer
    Public IsOrOptionSelected As Nullable(Of Boolean)
End Class
