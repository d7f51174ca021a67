Imports System.Drawing.Printing
Imports System.Runtime.Serialization
Imports Tormevo.Framework
#Region " Namespace Tormevo.Model.Lookup "
Namespace Lookup
    ''' <summary>
    ''' A list of Medicaid formulas.
    ''' </summary>
    <Serializable()> _
    Public Class MedicaidFormula
        Inherits LookupBase

#Region "Properties"

        Private _FoodSubcategoryID As Integer
        <DataMember()> _
        Public Property FoodSubcategoryID() As Integer
            Get
                Return _FoodSubcategoryID
            End Get
            Set(value As Integer)
                _FoodSubcategoryID = value
            End Set
        End Property

        Private _HCPCSCode As String
        <DataMember()> _
        Public Property HCPCSCode() As String
            Get
                Return _HCPCSCode
            End Get
            Set(value As String)
                _HCPCSCode = value
            End Set
        End Property

        Private _Formulation As String
        <DataMember()> _
        Public Property Formulation() As String
            Get
                Return _Formulation
            End Get
            Set(value As String)
                _Formulation = value
            End Set
        End Property

        Private _UnitsPerContainer As Decimal
        <DataMember()> _
        Public Property UnitsPerContainer() As Decimal
            Get
                Return _UnitsPerContainer
            End Get
            Set(value As Decimal)
                _UnitsPerContainer = value
            End Set
        End Property

#End Region

    End Class

    ''' <summary>
    ''' An association between TIP report a TIP report column (calculated value).
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class TipReportColumnCalculation
        Inherits LookupBase

        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property ctTipReportColumnID() As Integer?

        <DataMember()> _
        Public Property TipReportColumn() As TipReportColumn

        <DataMember()> _
        Public Property ToolTipText() As String

        ''' <summary>
        ''' This property has no DataMember attribute, so data-contract serialization does not write
        ''' it. Reads and writes go straight through to the inherited DisplayOrder.
        ''' </summary>
        Public Property DefaultDisplayOrder() As Integer
            Get
                Return DisplayOrder
            End Get
            Set(value As Integer)
                DisplayOrder = value
            End Set
        End Property

        <DataMember()> _
        Public Property DefaultThreshold() As Decimal?

        <DataMember()> _
        Public Property DefaultWeight() As Decimal?

    End Class

    ''' <summary>
    ''' A column on a TIP report; identifying the type of financial or other information being displayed.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class TipReportColumn
        Inherits LookupBase

        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property RiskCode() As String

        <DataMember()> _
        Public Property SanctionReasonCode() As String

        <DataMember()> _
        Public Property SanctionTypeCode() As String

        <DataMember()> _
        Public Property Width() As Integer

        <DataMember()> _
        Public Property StartIndex() As Integer

        <DataMember()> _
        Public Property EndIndex() As Integer

        <DataMember()> _
        Public Property ValuesText() As String

        <DataMember()> _
        Public Property ExampleText() As String

        <DataMember()> _
        Public Property TipReportColumnCalculations() As ICollection(Of TipReportColumnCalculation)

    End Class

    ''' <summary>
    ''' A reason why a farmers’ market requires correction/resubmission.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class FMRejectedReason
        Inherits LookupBase

        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property Code() As String

    End Class

    ''' <summary>
    '''  The type of minimum inventory definition.
    ''' </summary>
    <Serializable()> _
    Public Class MinimumInventoryDefinitionType
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A type of font which may be used on warning letters.
    ''' </summary>
    <Serializable()> _
    Public Class Font
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A font style which may be used on warning letters.
    ''' </summary>
    <Serializable()> _
    Public Class FontStyle
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A font weight which may be used on warning letters.
    ''' </summary>
    <Serializable()> _
    Public Class FontWeight
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A package type.
    ''' </summary>
    <Serializable()> _
    Public Class PackageType
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' The type of a monitoring visit.
    ''' </summary>
    <Serializable()> _
    Public Class MonitoringVisitType
        Inherits LookupBase

        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property TIP As Boolean

    End Class

    ''' <summary>
    ''' A reason for clearing a pending list item.
    ''' </summary>
    <Serializable()> _
    Public Class PendingListClearReason
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' The final assessment for a case file.
    ''' </summary>
    <Serializable()> _
    Public Class CaseFileFinalAssessment
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A cell phone carrier.
    ''' </summary>
    <Serializable()> _
    Public Class CellPhoneCarrier
        Inherits LookupBase

        <DataMember()> _
        Public Property SMSGateway As String

    End Class

    Public Class CustomValueCollectionItem
        Inherits LookupBase

        Private _Value As Object
        Public Property Value() As Object
            Get
                Return _Value
            End Get
            Set(ByVal value As Object)
                _Value = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies the base lookup fields and Value from the given item. Value is assigned by
        ''' reference, so both items share the same object.
        ''' </summary>
        Public Sub New(CustomValueItem As CustomValueCollectionItem)

            Me.ID = CustomValueItem.ID
            Me.Name = CustomValueItem.Name
            Me.Value = CustomValueItem.Value
            Me.DisplayOrder = CustomValueItem.DisplayOrder
            Me.IsActive = CustomValueItem.IsActive

        End Sub

    End Class

    ''' <summary>
    ''' The type of sanction transaction.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class SanctionTransactionType
        Inherits LookupBase

    End Class

    <Serializable()> _
    <DataContract()> _
    Public Class AutomatedProcessingType
        Inherits LookupBase

        Public Shared Function GetByID(ByVal ID As Integer) As AutomatedProcessingType

            ' The lookup reads from the configured list, not the database, so only types present
            ' in Configuration.Current can be found.
            Dim configuredTypes As IList(Of AutomatedProcessingType) = Configuration.Current.AutomatedProcessingTypes
            Dim sorted = (From _item In configuredTypes Select _item).ToList()
            ' Entries keep their configured order. With duplicate IDs the first one wins, and when
            ' nothing matches the function returns Nothing.
            Dim task = (From _task In sorted Where _task.ID = ID).FirstOrDefault()
            Return task

        End Function

    End Class

    <Serializable()> _
    Public Class VendorTrainingLocation
        Inherits LookupBase

    End Class

    <Serializable()> _
    Partial Public Class EbtMessageType
        Inherits LookupBase

        <DataMember()>
        Public Property MessageType As String

        Public Function GetMessageTypeCode() As MessageTypeCode

            ' Parses this record's MessageType under the same rules as the shared overload, so a
            ' malformed MessageType throws here too.
            Return GetMessageTypeCode(MessageType)

        End Function
        Public Shared Function GetStringValue(ByVal messageTypeCode As EbtMessageType.MessageTypeCode) As String
            ' The enum's numeric value is left-padded with zeros to four characters, so code 210
            ' becomes "0210". PadLeft never truncates, so a value of 10000 or more comes back with
            ' all its digits.
            Return CInt(messageTypeCode).ToString().PadLeft(4, "0"c)
        End Function

        Public Shared Function GetMessageTypeCode(ByVal messageTypeCode As String) As EbtMessageType.MessageTypeCode
            ' CInt parses the text, so leading zeros are dropped: "0210" gives 210. Text that is
            ' not numeric throws an InvalidCastException rather than returning a default code.
            Return CInt(messageTypeCode)
        End Function

        Public Shared Function GetAll() As IList(Of EbtMessageType)
            Return Configuration.Current.EbtMessageTypes
        End Function

    End Class

    ''' <summary>
    ''' Defines a reason why an EBT transaction was rejected.
    ''' </summary>    
    <Serializable()> _
    Public Class EBTRejectionReason
        Inherits LookupBase

    End Class

#Region " Customer Service Stuff "
    ''' <summary>
    ''' Classification of customer service issue type.
    ''' </summary>
    <Serializable()> _
    Public Class CustomerServiceIssueResolutionType
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A distribution system for a survey.
    ''' </summary>
    <Serializable()> _
    Public Class SurveyDistributionSystem
        Inherits LookupBase

        <DataMember()> _
        Public Property Fields As String

    End Class

#End Region

    ''' <summary>
    ''' A party to which a vendor third party billing may be assigned.
    ''' </summary>
    <Serializable()> _
    Public Class ThirdPartyBillingParty
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' A reason why a vendor record was terminated.
    ''' </summary>
    <Serializable()> _
    Public Class VendorTerminationReason
        Inherits LookupBase

    End Class

    <Serializable()> _
    Public Class EBTBenefitReconciliationException
        Inherits LookupBase

    End Class

    <Serializable()> _
    Public Class EBTBenefitReconciliationExceptionOutcome
        Inherits LookupBase

    End Class

#Region "Inventory"
    ''' <summary>
    ''' The status of an Inventory Return request.
    ''' </summary>
    <Serializable()> _
    Public Class InventoryReturnStatus
        Inherits LookupBase
    End Class

    <Serializable()> _
    Public Class DisposeReason
        Inherits LookupBase
    End Class

    ''' <summary>
    ''' The status of an Inventory Transfer request.
    ''' </summary>
    <Serializable()> _
        Public Class InventoryTransferRequestStatus
        Inherits LookupBase
    End Class

    '' <summary>
    '' The strategy used to submit a request to transfer inventory.
    '' </summary>
    <Serializable()> _
        Public Class InventoryTransferRequestSubmitToType
        Inherits LookupBase

    End Class
#End Region

    ''' <summary>
    ''' The education status of a staff member.
    ''' </summary>
    <Serializable()> _
    Public Class StaffEducationStatus
        Inherits LookupBase

    End Class

    ''' <summary>
    ''' The configuration for printing a type of label.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class PrintLabelType
        Inherits LookupBase

        Public Sub New()

        End Sub

        <DataMember()>
        Public Overridable Property LabelType As Integer

        <DataMember()>
        Public Overridable Property LabelsDown As Integer

        <DataMember()>
        Public Overridable Property LabelsAcross As Integer

        ''' <summary>
        ''' Comma-separated integers; they are read through NextTopList, which caches the parsed
        ''' result.
        ''' </summary>
        <DataMember()>
        Public Overridable Property NextTop As String

        ''' <summary>
        ''' Comma-separated integers; they are read through NextAcrossList, which caches the parsed
        ''' result.
        ''' </summary>
        <DataMember()>
        Public Overridable Property NextAcross As String

        <DataMember()>
        Public Overridable Property LabelWidthHeight As String

        <DataMember()>
        Public Overridable Property MarginsTBLR As String

        <DataMember()>
        Public Overridable Property SpacesHorizVert As String

        <DataMember()>
        Public Overridable Property LabelMarginsTopBottom As String

        <DataMember()>
        Public Overridable Property LabelMarginsLeftRight As String

        Private m_NextTopList As List(Of Integer)

        Public ReadOnly Property NextTopList As List(Of Integer)
            Get
                ' The list is parsed on first read and cached, and GetValueList never returns
                ' Nothing. Any later change to NextTop is therefore ignored by this property.
                ' Callers also share this one list instance, so changes they make to it persist.
                If m_NextTopList Is Nothing Then m_NextTopList = GetValueList(NextTop)
                Return m_NextTopList
            End Get
        End Property

        Private m_NextAcrossList As List(Of Integer)

        Public ReadOnly Property NextAcrossList As List(Of Integer)
            Get
                ' Cached the same way as NextTopList: changes to NextAcross after the first read
                ' are not picked up.
                If m_NextAcrossList Is Nothing Then m_NextAcrossList = GetValueList(NextAcross)
                Return m_NextAcrossList
            End Get
        End Property

        ''' <summary>
        ''' Turns comma-separated text such as "10,25,40" into the integers 10, 25 and 40, in their
        ''' original order.
        ''' </summary>
        Private Function GetValueList(ByVal CSV As String) As List(Of Integer)

            Dim LabelList As New List(Of Integer)

            ' Nothing or an empty string yields an empty list rather than an error.
            If CSV IsNot Nothing AndAlso CSV.Length > 0 Then
                Dim vals() As String = Split(CSV, ",")
                For Each val As String In vals
                    ' Every piece must convert to an integer. A doubled or trailing comma such as
                    ' "1,,2" or "1,2," leaves an empty piece, and CInt throws on it, so the whole
                    ' parse fails.
                    LabelList.Add(CInt(val))
                Next
            End If

            Return LabelList

        End Function

        Public Shared Function GetPrintLabelTypes() As List(Of PrintLabelType)

            ' Each call goes to the data service; nothing is cached here, so callers that need the
            ' list repeatedly should hold on to it.
            Return DataServicesFactory.GetCommonDataservice().GetPrintLabelTypes()

        End Function
    End Class

End Namespace
#End Region
