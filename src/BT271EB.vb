''' <summary>
''' Entity class whose constructor gives each of its four child collections an empty HashSet. Code
''' can therefore add to BT271Excp, BT271Message, BT271Related or FREligibilities straight away
''' without null checks. The parent BT271Subscriber is reached through BT271SubscriberID, which is
''' nullable, so a row need not have a parent. All navigation properties are Overridable, so a
''' subclass such as a lazy-loading proxy can supply them. EligDate is held as text alongside
''' EligDateFormat, while Mod_DateTime is a real Date.
''' </summary>
Public Class BT271EB
    Public Sub New()
        Me.BT271Excp = New HashSet(Of BT271Excp)()
        Me.BT271Message = New HashSet(Of BT271Message)()
        Me.BT271Related = New HashSet(Of BT271Related)()
        Me.FREligibilities = New HashSet(Of FREligibility)()
    End Sub

    Public Property BT271EBID As Integer
    Public Property BT271SubscriberID As Nullable(Of Integer)
    Public Property EBCode As String
    Public Property CoverageCode As String
    Public Property ServiceTypeCode As String
    Public Property InsuranceTypeCode As String
    Public Property PlanDesc As String
    Public Property EligTimeQualifier As String
    Public Property BenefitAmount As Decimal
    Public Property BenefitPercent As Decimal
    Public Property QuantityQualifier As String
    Public Property Quantity As Decimal
    Public Property EligDateQualifier As String
    Public Property EligDateFormat As String
    Public Property EligDate As String
    Public Property PlanNumber As String
    Public Property MedicareID As String
    Public Property PolicyNum As String
    Public Property GroupNum As String
    Public Property ServiceTimeQualifier As String
    Public Property ServiceFreq As Integer
    Public Property Mod_DateTime As Date

    Public Overridable Property BT271Subscriber As BT271Subscriber
    Public Overridable Property BT271Excp As ICollection(Of BT271Excp)
    Public Overridable Property BT271Message As ICollection(Of BT271Message)
    Public Overridable Property BT271Related As ICollection(Of BT271Related)
    Public Overridable Property FREligibilities As ICollection(Of FREligibility)

End Class
