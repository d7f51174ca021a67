Imports System.Collections.Generic
Imports System.Configuration
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Threading.Tasks
Imports Tormevo.DataServices.Factory
Imports Tormevo.Model.Lookup

<Serializable(), DataContract()>
Partial Public Class Configuration
    Inherits ModelBase

    ''' <summary>
    ''' Keeps one shared set of lookup lists, each fetched from the common data service as a binary
    ''' payload and deserialized into a typed list the first time its property is read. The shared
    ''' Current property creates the single instance through Initialize. Initialize fills a
    ''' per-entity timestamp dictionary, reads the refresh interval from app settings and starts a
    ''' background food load. Timed getters compare their entity's timestamp with m_RefreshTimeLimit
    ''' and fetch again once it is exceeded; untimed getters load once. A list is dropped through
    ''' its setter or RequestRefreshLookup, and the whole instance through
    ''' ResetConfigurationDataOnLogout, so the next read fetches again.
    ''' </summary>
    Private Shared _Current As Configuration
    ''' <summary>
    ''' Lock object for the second check in Initialize, so two threads that both see _Current as
    ''' Nothing still build only one instance.
    ''' </summary>
    Private Shared _SyncLockObject As New Object

    ' This value should be a multiple of 60 seconds and not less than zero
    Private Shared m_RefreshTimeLimit As New TimeSpan(0, 0, 60)
    ''' <summary>
    ''' Maps each ConfigurationEntities value, as an Integer, to the time its list was last fetched,
    ''' or to the time of initialization if it has not been fetched since. Only
    ''' LoadConfigurationTablesList creates it, and only for the instance in _Current. Timed getters
    ''' and UpdateItems index it with no existence check, so it must exist before any timed list is
    ''' first stored or read. It is not a DataMember, so a copy built by DataContract
    ''' deserialization carries no dictionary.
    ''' </summary>
    Private m_ConfigurationTablesList As Dictionary(Of Integer, DateTime)

    ''' <summary>Global instance of the configuration.</summary>
    Public Shared ReadOnly Property Current As Configuration
        Get
            ' Checks outside the lock so reads after the first one skip locking; Initialize checks
            ' again inside the lock before creating anything.
            If _Current Is Nothing Then
                Initialize()
            End If
            ' After Initialize returns, this is the instance Initialize stored, unless
            ' ResetConfigurationDataOnLogout has cleared it in the meantime.
            Return _Current
        End Get
    End Property

    ''' <summary>
    ''' Has no cache: every call goes to the common data service and returns the version string it
    ''' reports.
    ''' </summary>
    Public Shared Function GetServiceVersion() As String
        Return DataServicesFactory.GetCommonDataservice().GetApplicationVersion()
    End Function

    ''' <summary>
    ''' Shared by every lookup getter and by GetCleanCopyOfHealthConditions. It wraps the bytes in a
    ''' MemoryStream and lets BinaryFormatter rebuild the object graph. A Nothing array makes the
    ''' MemoryStream constructor throw ArgumentNullException before any deserialization happens.
    ''' </summary>
    Private Function DeserializeLookup(Of Type1)(Bytes As Byte()) As Type1
        Dim bf As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(Bytes)
        ' Deserialize returns Object, and the return converts it to Type1, so a payload holding a
        ' different type fails here with an InvalidCastException rather than inside the formatter.
        Return bf.Deserialize(ms)
    End Function

    ''' <summary>
    ''' Clears every public property whose name, minus its last character, appears anywhere in
    ''' ChangedProperty. Clearing goes through each setter, so the next read of that property
    ''' fetches from the service again. A single name can clear several lists; see the matching rule
    ''' at the Contains test below.
    ''' </summary>
    Public Sub RequestRefreshLookup(ChangedProperty As String)
        ' Reflects over the runtime type's public properties, so matching also looks at Current,
        ' IsFoodLoaded and any property that other parts of this partial class declare.
        Dim classProperties As List(Of PropertyInfo) = Me.GetType().GetProperties().ToList

        For Each myProperty As PropertyInfo In classProperties
            ' Worked example: for property Races the test string is "Race", which "Races"
            ' contains, so Races is cleared. For "HealthConditionTypes", both "HealthCondition"
            ' (from HealthConditions) and "HealthConditionTyp" (from HealthConditionType) are
            ' contained, so both lists are cleared. Matching is case-sensitive and is done on
            ' property names, not on the service keys passed to GetConfigurationLookup.
            If ChangedProperty.Contains(myProperty.Name.Substring(0, myProperty.Name.Length - 1)) Then
                ' The last argument is the index list, which is Nothing because none of these
                ' properties is indexed; the value Nothing goes to the setter and empties the
                ' backing field.
                myProperty.SetValue(Me, Nothing, Nothing)
            End If
        Next
    End Sub


    Private m_FundConversionTypes As IList(Of FundConversionType)
    ''' <summary>
    ''' Untimed lookup under the service key "FundConversionTypes": fetched on the first read and
    ''' then kept, since the getter tests only for Nothing. A fetch that yields an empty list is
    ''' kept too; only Nothing causes another fetch.
    ''' </summary>
    <DataMember()> Public Property FundConversionTypes As IList(Of FundConversionType)
        Get
            If Me.m_FundConversionTypes Is Nothing Then
                Me.m_FundConversionTypes = DeserializeLookup(Of List(Of FundConversionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FundConversionTypes"))
            End If

            Return Me.m_FundConversionTypes
        End Get
        Set(value As IList(Of FundConversionType))
            Me.m_FundConversionTypes = value
        End Set
    End Property

    Private m_FIOverridePaymentReasons As IList(Of FIOverridePaymentReason)
    ''' <summary>
    ''' Timed lookup: reloaded on read once ctFIOverridePaymentReasons is older than
    ''' m_RefreshTimeLimit, as well as whenever the field is Nothing.
    ''' </summary>
    <DataMember()> Public Property FIOverridePaymentReasons As IList(Of FIOverridePaymentReason)

        Get
            ' OrElse reads the timestamp only when a list is already held. The comparison is
            ' strict, so with the two-hour default a list stamped at minute 0 is still returned at
            ' minute 120 and fetched again on the first read at minute 121. Because the list is
            ' already held at that point, the dictionary lookup needs m_ConfigurationTablesList to
            ' exist and to contain this key.
            If Me.m_FIOverridePaymentReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFIOverridePaymentReasons) > m_RefreshTimeLimit Then
                Me.m_FIOverridePaymentReasons = DeserializeLookup(Of List(Of FIOverridePaymentReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FIOverridePaymentReasons"))
                ' The stamp is written only after the fetch succeeds, so if the service call or
                ' deserialization throws, both field and stamp stay as they were and the next read
                ' tries again.
                m_ConfigurationTablesList(ConfigurationEntities.ctFIOverridePaymentReasons) = TormevoDateTime.Now
            End If
            Return Me.m_FIOverridePaymentReasons
        End Get
        Set(value As IList(Of FIOverridePaymentReason))
            Me.m_FIOverridePaymentReasons = value
        End Set
    End Property


    Private m_FIReconciliationExceptions As IList(Of FIReconciliationException)
    ''' <summary>
    ''' Untimed "FIReconciliationExceptions" lookup. Once loaded, it changes on this instance only
    ''' through the setter, including a clear by RequestRefreshLookup.
    ''' </summary>
    <DataMember()> Public Property FIReconciliationExceptions As IList(Of FIReconciliationException)
        Get
            If Me.m_FIReconciliationExceptions Is Nothing Then
                Me.m_FIReconciliationExceptions = DeserializeLookup(Of List(Of FIReconciliationException))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FIReconciliationExceptions"))
            End If

            Return Me.m_FIReconciliationExceptions
        End Get
        Set(value As IList(Of FIReconciliationException))
            Me.m_FIReconciliationExceptions = value
        End Set
    End Property

    Private m_AddressStates As IList(Of State)
    ''' <summary>
    ''' Untimed list of State items under the key "AddressStates". It loads on first access and is
    ''' never checked against the refresh clock.
    ''' </summary>
    <DataMember()> Public Property AddressStates As IList(Of State)
        Get
            If Me.m_AddressStates Is Nothing Then
                Me.m_AddressStates = DeserializeLookup(Of List(Of State))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AddressStates"))
            End If

            Return Me.m_AddressStates
        End Get
        Set(value As IList(Of State))
            Me.m_AddressStates = value
        End Set
    End Property

    Private m_LanguagesRead As IList(Of LanguageRead)
    ''' <summary>
    ''' Timed "LanguagesRead" lookup keyed by ctLanguagesRead. A stale stamp or a Nothing field
    ''' triggers a new fetch, followed by a fresh stamp.
    ''' </summary>
    <DataMember()> Public Property LanguagesRead As IList(Of LanguageRead)
        Get
            If Me.m_LanguagesRead Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctLanguagesRead) > m_RefreshTimeLimit Then
                Me.m_LanguagesRead = DeserializeLookup(Of List(Of LanguageRead))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("LanguagesRead"))
                m_ConfigurationTablesList(ConfigurationEntities.ctLanguagesRead) = TormevoDateTime.Now
            End If

            Return Me.m_LanguagesRead
        End Get
        Set(value As IList(Of LanguageRead))
            Me.m_LanguagesRead = value
        End Set
    End Property

    Private m_LanguagesSpoken As IList(Of LanguageSpoken)
    ''' <summary>
    ''' Timed "LanguagesSpoken" lookup with its own ctLanguagesSpoken stamp, so its refresh is
    ''' independent of LanguagesRead even though the two look alike.
    ''' </summary>
    <DataMember()> Public Property LanguagesSpoken As IList(Of LanguageSpoken)
        Get
            If Me.m_LanguagesSpoken Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctLanguagesSpoken) > m_RefreshTimeLimit Then
                Me.m_LanguagesSpoken = DeserializeLookup(Of List(Of LanguageSpoken))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("LanguagesSpoken"))
                m_ConfigurationTablesList(ConfigurationEntities.ctLanguagesSpoken) = TormevoDateTime.Now
            End If
            Return Me.m_LanguagesSpoken
        End Get
        Set(value As IList(Of LanguageSpoken))
            Me.m_LanguagesSpoken = value
        End Set
    End Property

    Private m_PhysicalPresenceExceptions As IList(Of ExceptionReason)
    ''' <summary>
    ''' Timed list whose element type is ExceptionReason, fetched under "PhysicalPresenceExceptions"
    ''' and aged with ctPhysicalPresenceExceptions.
    ''' </summary>
    <DataMember()> Public Property PhysicalPresenceExceptions As IList(Of ExceptionReason)
        Get
            If Me.m_PhysicalPresenceExceptions Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPhysicalPresenceExceptions) > m_RefreshTimeLimit Then
                Me.m_PhysicalPresenceExceptions = DeserializeLookup(Of List(Of ExceptionReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PhysicalPresenceExceptions"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPhysicalPresenceExceptions) = TormevoDateTime.Now
            End If
            Return Me.m_PhysicalPresenceExceptions
        End Get
        Set(value As IList(Of ExceptionReason))
            Me.m_PhysicalPresenceExceptions = value
        End Set
    End Property

    Private m_SpecialNeeds As IList(Of SpecialNeed)
    ''' <summary>
    ''' Timed "SpecialNeeds" lookup. Assigning a non-Nothing list through the setter does not update
    ''' ctSpecialNeeds, so a list set by a caller can be replaced on the next read if the old stamp
    ''' has already run past the limit.
    ''' </summary>
    <DataMember()> Public Property SpecialNeeds As IList(Of SpecialNeed)
        Get
            If Me.m_SpecialNeeds Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctSpecialNeeds) > m_RefreshTimeLimit Then
                Me.m_SpecialNeeds = DeserializeLookup(Of List(Of SpecialNeed))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SpecialNeeds"))
                m_ConfigurationTablesList(ConfigurationEntities.ctSpecialNeeds) = TormevoDateTime.Now
            End If
            Return Me.m_SpecialNeeds
        End Get
        Set(value As IList(Of SpecialNeed))
            Me.m_SpecialNeeds = value
        End Set
    End Property

    Private m_FoodDistributionRuleMaximumQuantityPerFIs As IList(Of FoodDistributionRuleMaximumQuantityPerFI)
    ''' <summary>
    ''' Timed lookup whose clock entry is ctFoodDistributionRuleToctMaximumQuantityPerFIs and whose
    ''' service key is the string "FoodDistributionRuleToctMaximumQuantityPerFIs". Both differ from
    ''' the property name, so the service key must be kept exactly as written.
    ''' </summary>
    <DataMember()> Public Property FoodDistributionRuleMaximumQuantityPerFIs As IList(Of FoodDistributionRuleMaximumQuantityPerFI)
        Get
            If Me.m_FoodDistributionRuleMaximumQuantityPerFIs Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFoodDistributionRuleToctMaximumQuantityPerFIs) > m_RefreshTimeLimit Then
                Me.m_FoodDistributionRuleMaximumQuantityPerFIs = DeserializeLookup(Of List(Of FoodDistributionRuleMaximumQuantityPerFI))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FoodDistributionRuleToctMaximumQuantityPerFIs"))
                m_ConfigurationTablesList(ConfigurationEntities.ctFoodDistributionRuleToctMaximumQuantityPerFIs) = TormevoDateTime.Now
            End If
            Return Me.m_FoodDistributionRuleMaximumQuantityPerFIs
        End Get
        Set(value As IList(Of FoodDistributionRuleMaximumQuantityPerFI))
            Me.m_FoodDistributionRuleMaximumQuantityPerFIs = value
        End Set
    End Property

    Private m_FoodPurchaseSizes As IList(Of FoodPurchaseSize)
    ''' <summary>
    ''' Timed "FoodPurchaseSizes" lookup, re-read from the service after ctFoodPurchaseSizes exceeds
    ''' the refresh limit.
    ''' </summary>
    <DataMember()> Public Property FoodPurchaseSizes As IList(Of FoodPurchaseSize)
        Get
            If Me.m_FoodPurchaseSizes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFoodPurchaseSizes) > m_RefreshTimeLimit Then
                Me.m_FoodPurchaseSizes = DeserializeLookup(Of List(Of FoodPurchaseSize))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FoodPurchaseSizes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctFoodPurchaseSizes) = TormevoDateTime.Now
            End If
            Return Me.m_FoodPurchaseSizes
        End Get
        Set(value As IList(Of FoodPurchaseSize))
            Me.m_FoodPurchaseSizes = value
        End Set
    End Property

    Private m_ParticipationMonths As IList(Of ParticipationMonth)
    ''' <summary>
    ''' Timed "ParticipationMonths" lookup; a read within the limit returns the cached list instance
    ''' itself, so changes a caller makes to it are visible to every other reader.
    ''' </summary>
    <DataMember()> Public Property ParticipationMonths As IList(Of ParticipationMonth)
        Get
            If Me.m_ParticipationMonths Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctParticipationMonths) > m_RefreshTimeLimit Then
                Me.m_ParticipationMonths = DeserializeLookup(Of List(Of ParticipationMonth))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ParticipationMonths"))
                m_ConfigurationTablesList(ConfigurationEntities.ctParticipationMonths) = TormevoDateTime.Now
            End If
            Return Me.m_ParticipationMonths
        End Get
        Set(value As IList(Of ParticipationMonth))
            Me.m_ParticipationMonths = value
        End Set
    End Property

    Private m_IdentityDocuments As IList(Of IdentityDocument)
    ''' <summary>
    ''' Timed "IdentityDocuments" lookup aged by ctIdentityDocuments.
    ''' </summary>
    <DataMember()> Public Property IdentityDocuments As IList(Of IdentityDocument)
        Get
            If Me.m_IdentityDocuments Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctIdentityDocuments) > m_RefreshTimeLimit Then
                Me.m_IdentityDocuments = DeserializeLookup(Of List(Of IdentityDocument))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("IdentityDocuments"))
                m_ConfigurationTablesList(ConfigurationEntities.ctIdentityDocuments) = TormevoDateTime.Now
            End If
            Return Me.m_IdentityDocuments
        End Get
        Set(value As IList(Of IdentityDocument))
            Me.m_IdentityDocuments = value
        End Set
    End Property

    Private m_Races As IList(Of Race)
    ''' <summary>
    ''' Untimed "Races" lookup, loaded once per instance; RequestRefreshLookup("Races") clears it
    ''' because the name contains "Race".
    ''' </summary>
    <DataMember()> Public Property Races As IList(Of Race)
        Get
            If Me.m_Races Is Nothing Then
                Me.m_Races = DeserializeLookup(Of List(Of Race))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("Races"))
            End If
            Return Me.m_Races
        End Get
        Set(value As IList(Of Race))
            Me.m_Races = value
        End Set
    End Property

    Private m_Ethnicities As IList(Of Ethnicity)
    ''' <summary>
    ''' Untimed "Ethnicities" lookup; no clock entry is consulted, so the dictionary does not need
    ''' to exist for this getter to work.
    ''' </summary>
    <DataMember()> Public Property Ethnicities As IList(Of Ethnicity)
        Get
            If Me.m_Ethnicities Is Nothing Then
                Me.m_Ethnicities = DeserializeLookup(Of List(Of Ethnicity))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("Ethnicities"))
            End If

            Return Me.m_Ethnicities
        End Get
        Set(value As IList(Of Ethnicity))
            Me.m_Ethnicities = value
        End Set
    End Property

    Private m_EducationLevels As IList(Of EducationLevel)
    ''' <summary>
    ''' Untimed "EducationLevels" lookup, fetched on first read only.
    ''' </summary>
    <DataMember()> Public Property EducationLevels As IList(Of EducationLevel)
        Get
            If Me.m_EducationLevels Is Nothing Then
                Me.m_EducationLevels = DeserializeLookup(Of List(Of EducationLevel))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EducationLevels"))
            End If

            Return Me.m_EducationLevels
        End Get
        Set(value As IList(Of EducationLevel))
            Me.m_EducationLevels = value
        End Set
    End Property

    Private m_EmploymentStatuses As IList(Of EmploymentStatus)
    ''' <summary>
    ''' Timed "EmploymentStatuses" lookup aged by ctEmploymentStatuses.
    ''' </summary>
    <DataMember()> Public Property EmploymentStatuses As IList(Of EmploymentStatus)
        Get
            If Me.m_EmploymentStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctEmploymentStatuses) > m_RefreshTimeLimit Then
                Me.m_EmploymentStatuses = DeserializeLookup(Of List(Of EmploymentStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EmploymentStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctEmploymentStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_EmploymentStatuses
        End Get
        Set(value As IList(Of EmploymentStatus))
            Me.m_EmploymentStatuses = value
        End Set
    End Property

    Private m_HomelessStatuses As IList(Of HomelessStatus)
    ''' <summary>
    ''' Timed "HomelessStatuses" lookup; the outer parentheses in the test do not change its
    ''' meaning, which is the same Nothing-or-stale check the other timed getters use.
    ''' </summary>
    <DataMember()> Public Property HomelessStatuses As IList(Of HomelessStatus)
        Get
            If (Me.m_HomelessStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctHomelessStatuses) > m_RefreshTimeLimit) Then
                Me.m_HomelessStatuses = DeserializeLookup(Of List(Of HomelessStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HomelessStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctHomelessStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_HomelessStatuses
        End Get
        Set(value As IList(Of HomelessStatus))
            Me.m_HomelessStatuses = value
        End Set
    End Property

    Private m_MilitaryStatuses As IList(Of MilitaryStatus)
    ''' <summary>
    ''' Untimed "MilitaryStatuses" lookup that stays cached until cleared.
    ''' </summary>
    <DataMember()> Public Property MilitaryStatuses As IList(Of MilitaryStatus)
        Get
            If Me.m_MilitaryStatuses Is Nothing Then
                Me.m_MilitaryStatuses = DeserializeLookup(Of List(Of MilitaryStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MilitaryStatuses"))
            End If

            Return Me.m_MilitaryStatuses
        End Get
        Set(value As IList(Of MilitaryStatus))
            Me.m_MilitaryStatuses = value
        End Set
    End Property

    Private m_DisposeReasons As IList(Of DisposeReason)
    ''' <summary>
    ''' Timed "DisposeReasons" lookup with stamp ctDisposeReasons.
    ''' </summary>
    <DataMember()> Public Property DisposeReasons As IList(Of DisposeReason)
        Get
            If Me.m_DisposeReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctDisposeReasons) > m_RefreshTimeLimit Then
                Me.m_DisposeReasons = DeserializeLookup(Of List(Of DisposeReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("DisposeReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctDisposeReasons) = TormevoDateTime.Now
            End If
            Return Me.m_DisposeReasons
        End Get
        Set(value As IList(Of DisposeReason))
            Me.m_DisposeReasons = value
        End Set
    End Property

    Private m_InventoryReturnStatuses As IList(Of InventoryReturnStatus)
    ''' <summary>
    ''' Timed "InventoryReturnStatuses" lookup with stamp ctInventoryReturnStatuses.
    ''' </summary>
    <DataMember()> Public Property InventoryReturnStatuses As IList(Of InventoryReturnStatus)
        Get
            If Me.m_InventoryReturnStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInventoryReturnStatuses) > m_RefreshTimeLimit Then
                Me.m_InventoryReturnStatuses = DeserializeLookup(Of List(Of InventoryReturnStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryReturnStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInventoryReturnStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_InventoryReturnStatuses
        End Get
        Set(value As IList(Of InventoryReturnStatus))
            Me.m_InventoryReturnStatuses = value
        End Set
    End Property

    Private m_MaritalStatuses As IList(Of MaritalStatus)
    ''' <summary>
    ''' Untimed "MaritalStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property MaritalStatuses As IList(Of MaritalStatus)
        Get
            If Me.m_MaritalStatuses Is Nothing Then
                Me.m_MaritalStatuses = DeserializeLookup(Of List(Of MaritalStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MaritalStatuses"))
            End If

            Return Me.m_MaritalStatuses
        End Get
        Set(value As IList(Of MaritalStatus))
            Me.m_MaritalStatuses = value
        End Set
    End Property

    Private m_ProxyReasonsInactivated As IList(Of ReasonInactivated)
    ''' <summary>
    ''' Timed list of ReasonInactivated items under the key "ProxyReasonsInactivated", aged by
    ''' ctProxyReasonsInactivated.
    ''' </summary>
    <DataMember()> Public Property ProxyReasonsInactivated As IList(Of ReasonInactivated)
        Get
            If Me.m_ProxyReasonsInactivated Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctProxyReasonsInactivated) > m_RefreshTimeLimit Then
                Me.m_ProxyReasonsInactivated = DeserializeLookup(Of List(Of ReasonInactivated))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ProxyReasonsInactivated"))
                m_ConfigurationTablesList(ConfigurationEntities.ctProxyReasonsInactivated) = TormevoDateTime.Now
            End If
            Return Me.m_ProxyReasonsInactivated
        End Get
        Set(value As IList(Of ReasonInactivated))
            Me.m_ProxyReasonsInactivated = value
        End Set
    End Property

    Private m_MigrantStatuses As IList(Of MigrantStatus)
    ''' <summary>
    ''' Timed "MigrantStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property MigrantStatuses As IList(Of MigrantStatus)
        Get
            If Me.m_MigrantStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMigrantStatuses) > m_RefreshTimeLimit Then
                Me.m_MigrantStatuses = DeserializeLookup(Of List(Of MigrantStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MigrantStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMigrantStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_MigrantStatuses
        End Get
        Set(value As IList(Of MigrantStatus))
            Me.m_MigrantStatuses = value
        End Set
    End Property

    Private m_VoterRegistrations As IList(Of VoterRegistration)
    ''' <summary>
    ''' Timed "VoterRegistrations" lookup aged by ctVoterRegistrations.
    ''' </summary>
    <DataMember()> Public Property VoterRegistrations As IList(Of VoterRegistration)
        Get
            If Me.m_VoterRegistrations Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVoterRegistrations) > m_RefreshTimeLimit Then
                Me.m_VoterRegistrations = DeserializeLookup(Of List(Of VoterRegistration))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VoterRegistrations"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVoterRegistrations) = TormevoDateTime.Now
            End If
            Return Me.m_VoterRegistrations
        End Get
        Set(value As IList(Of VoterRegistration))
            Me.m_VoterRegistrations = value
        End Set
    End Property

    Private m_ProofsOfFosterCare As IList(Of ProofOfFosterCare)
    ''' <summary>
    ''' Timed "ProofsOfFosterCare" lookup; the clock entry ctProofsOfFosterCare matches the service
    ''' key.
    ''' </summary>
    <DataMember()> Public Property ProofsOfFosterCare As IList(Of ProofOfFosterCare)
        Get
            If Me.m_ProofsOfFosterCare Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctProofsOfFosterCare) > m_RefreshTimeLimit Then
                Me.m_ProofsOfFosterCare = DeserializeLookup(Of List(Of ProofOfFosterCare))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ProofsOfFosterCare"))
                m_ConfigurationTablesList(ConfigurationEntities.ctProofsOfFosterCare) = TormevoDateTime.Now
            End If
            Return Me.m_ProofsOfFosterCare
        End Get
        Set(value As IList(Of ProofOfFosterCare))
            Me.m_ProofsOfFosterCare = value
        End Set
    End Property

    Private m_ZeroIncomeReasons As IList(Of ZeroIncomeReason)
    ''' <summary>
    ''' Timed "ZeroIncomeReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property ZeroIncomeReasons As IList(Of ZeroIncomeReason)
        Get
            If Me.m_ZeroIncomeReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctZeroIncomeReasons) > m_RefreshTimeLimit Then
                Me.m_ZeroIncomeReasons = DeserializeLookup(Of List(Of ZeroIncomeReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ZeroIncomeReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctZeroIncomeReasons) = TormevoDateTime.Now
            End If
            Return Me.m_ZeroIncomeReasons
        End Get
        Set(value As IList(Of ZeroIncomeReason))
            Me.m_ZeroIncomeReasons = value
        End Set
    End Property

    Private m_IncomeSources As IList(Of IncomeSource)
    ''' <summary>
    ''' Timed "IncomeSources" lookup with stamp ctIncomeSources.
    ''' </summary>
    <DataMember()> Public Property IncomeSources As IList(Of IncomeSource)
        Get
            If Me.m_IncomeSources Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctIncomeSources) > m_RefreshTimeLimit Then
                Me.m_IncomeSources = DeserializeLookup(Of List(Of IncomeSource))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("IncomeSources"))
                m_ConfigurationTablesList(ConfigurationEntities.ctIncomeSources) = TormevoDateTime.Now
            End If
            Return Me.m_IncomeSources
        End Get
        Set(value As IList(Of IncomeSource))
            Me.m_IncomeSources = value
        End Set
    End Property

    Private m_IncomeProofs As IList(Of IncomeProof)
    ''' <summary>
    ''' Timed "IncomeProofs" lookup with stamp ctIncomeProofs.
    ''' </summary>
    <DataMember()> Public Property IncomeProofs As IList(Of IncomeProof)
        Get
            If Me.m_IncomeProofs Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctIncomeProofs) > m_RefreshTimeLimit Then
                Me.m_IncomeProofs = DeserializeLookup(Of List(Of IncomeProof))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("IncomeProofs"))
                m_ConfigurationTablesList(ConfigurationEntities.ctIncomeProofs) = TormevoDateTime.Now
            End If
            Return Me.m_IncomeProofs
        End Get
        Set(value As IList(Of IncomeProof))
            Me.m_IncomeProofs = value
        End Set
    End Property

    Private m_AdjunctProofs As IList(Of AdjunctProof)
    ''' <summary>
    ''' Timed "AdjunctProofs" lookup with stamp ctAdjunctProofs.
    ''' </summary>
    <DataMember()> Public Property AdjunctProofs As IList(Of AdjunctProof)
        Get
            If Me.m_AdjunctProofs Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctAdjunctProofs) > m_RefreshTimeLimit Then
                Me.m_AdjunctProofs = DeserializeLookup(Of List(Of AdjunctProof))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AdjunctProofs"))
                m_ConfigurationTablesList(ConfigurationEntities.ctAdjunctProofs) = TormevoDateTime.Now
            End If
            Return Me.m_AdjunctProofs
        End Get
        Set(value As IList(Of AdjunctProof))
            Me.m_AdjunctProofs = value
        End Set
    End Property

    Private m_PregnancyBirthResults As IList(Of PregnancyBirthResult)
    ''' <summary>
    ''' Untimed "PregnancyBirthResults" lookup.
    ''' </summary>
    <DataMember()> Public Property PregnancyBirthResults As IList(Of PregnancyBirthResult)
        Get
            If Me.m_PregnancyBirthResults Is Nothing Then
                Me.m_PregnancyBirthResults = DeserializeLookup(Of List(Of PregnancyBirthResult))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PregnancyBirthResults"))
            End If

            Return Me.m_PregnancyBirthResults
        End Get
        Set(value As IList(Of PregnancyBirthResult))
            Me.m_PregnancyBirthResults = value
        End Set
    End Property

    Private m_DeliveryTypes As IList(Of DeliveryType)
    ''' <summary>
    ''' Timed "DeliveryTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property DeliveryTypes As IList(Of DeliveryType)
        Get
            If Me.m_DeliveryTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctDeliveryTypes) > m_RefreshTimeLimit Then
                Me.m_DeliveryTypes = DeserializeLookup(Of List(Of DeliveryType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("DeliveryTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctDeliveryTypes) = TormevoDateTime.Now
            End If
            Return Me.m_DeliveryTypes
        End Get
        Set(value As IList(Of DeliveryType))
            Me.m_DeliveryTypes = value
        End Set
    End Property

    Private m_CellPhoneCarriers As IList(Of CellPhoneCarrier)
    ''' <summary>
    ''' Timed "CellPhoneCarriers" lookup aged by ctCellPhoneCarriers.
    ''' </summary>
    <DataMember()> Public Property CellPhoneCarriers As IList(Of CellPhoneCarrier)
        Get
            If Me.m_CellPhoneCarriers Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCellPhoneCarriers) > m_RefreshTimeLimit Then
                Me.m_CellPhoneCarriers = DeserializeLookup(Of List(Of CellPhoneCarrier))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CellPhoneCarriers"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCellPhoneCarriers) = TormevoDateTime.Now
            End If
            Return Me.m_CellPhoneCarriers
        End Get
        Set(value As IList(Of CellPhoneCarrier))
            Me.m_CellPhoneCarriers = value
        End Set
    End Property

    Private m_BreastfeedingFrequencies As IList(Of BreastFeedingFrequency)
    ''' <summary>
    ''' Timed list of BreastFeedingFrequency items; note that the type's capitalisation differs from
    ''' the property's, while the service key "BreastfeedingFrequencies" matches the property.
    ''' </summary>
    <DataMember()> Public Property BreastfeedingFrequencies As IList(Of BreastFeedingFrequency)
        Get
            If Me.m_BreastfeedingFrequencies Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastfeedingFrequencies) > m_RefreshTimeLimit Then
                Me.m_BreastfeedingFrequencies = DeserializeLookup(Of List(Of BreastFeedingFrequency))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastfeedingFrequencies"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastfeedingFrequencies) = TormevoDateTime.Now
            End If
            Return Me.m_BreastfeedingFrequencies
        End Get
        Set(value As IList(Of BreastFeedingFrequency))
            Me.m_BreastfeedingFrequencies = value
        End Set
    End Property

    Private m_BreastfeedingStoppedReasons As IList(Of BreastFeedingStoppedReason)
    ''' <summary>
    ''' Timed "BreastfeedingStoppedReasons" lookup holding BreastFeedingStoppedReason items.
    ''' </summary>
    <DataMember()> Public Property BreastfeedingStoppedReasons As IList(Of BreastFeedingStoppedReason)
        Get
            If Me.m_BreastfeedingStoppedReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastfeedingStoppedReasons) > m_RefreshTimeLimit Then
                Me.m_BreastfeedingStoppedReasons = DeserializeLookup(Of List(Of BreastFeedingStoppedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastfeedingStoppedReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastfeedingStoppedReasons) = TormevoDateTime.Now
            End If
            Return Me.m_BreastfeedingStoppedReasons
        End Get
        Set(value As IList(Of BreastFeedingStoppedReason))
            Me.m_BreastfeedingStoppedReasons = value
        End Set
    End Property

    Private m_HealthConditions As IList(Of HealthCondition)
    ''' <summary>
    ''' Timed "HealthConditions" lookup. GetCleanCopyOfHealthConditions reads it through this
    ''' getter, so a copy request can itself trigger a reload when ctHealthConditions has gone
    ''' stale.
    ''' </summary>
    <DataMember()> Public Property HealthConditions As IList(Of HealthCondition)
        Get
            If Me.m_HealthConditions Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctHealthConditions) > m_RefreshTimeLimit Then
                Me.m_HealthConditions = DeserializeLookup(Of List(Of HealthCondition))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HealthConditions"))
                m_ConfigurationTablesList(ConfigurationEntities.ctHealthConditions) = TormevoDateTime.Now
            End If
            Return Me.m_HealthConditions
        End Get
        Set(value As IList(Of HealthCondition))
            Me.m_HealthConditions = value
        End Set
    End Property

    Private m_InappropriateNutritionPractices As IList(Of InappropriateNutritionPractice)
    ''' <summary>
    ''' Timed "InappropriateNutritionPractices" lookup.
    ''' </summary>
    <DataMember()> Public Property InappropriateNutritionPractices As IList(Of InappropriateNutritionPractice)
        Get
            If Me.m_InappropriateNutritionPractices Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInappropriateNutritionPractices) > m_RefreshTimeLimit Then
                Me.m_InappropriateNutritionPractices = DeserializeLookup(Of List(Of InappropriateNutritionPractice))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InappropriateNutritionPractices"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInappropriateNutritionPractices) = TormevoDateTime.Now
            End If
            Return Me.m_InappropriateNutritionPractices
        End Get
        Set(value As IList(Of InappropriateNutritionPractice))
            Me.m_InappropriateNutritionPractices = value
        End Set
    End Property

    Private m_HealthConditionType As IList(Of HealthConditionType)
    ''' <summary>
    ''' Untimed lookup whose property, element type and service key all share the name
    ''' "HealthConditionType"; it loads once.
    ''' </summary>
    <DataMember()> Public Property HealthConditionType As IList(Of HealthConditionType)
        Get
            If Me.m_HealthConditionType Is Nothing Then
                Me.m_HealthConditionType = DeserializeLookup(Of List(Of HealthConditionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HealthConditionType"))
            End If

            Return Me.m_HealthConditionType
        End Get
        Set(value As IList(Of HealthConditionType))
            Me.m_HealthConditionType = value
        End Set
    End Property

    Private m_MedicalHomes As IList(Of MedicalHome)
    ''' <summary>
    ''' Timed "MedicalHomes" lookup aged by ctMedicalHomes.
    ''' </summary>
    <DataMember()> Public Property MedicalHomes As IList(Of MedicalHome)
        Get
            If Me.m_MedicalHomes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMedicalHomes) > m_RefreshTimeLimit Then
                Me.m_MedicalHomes = DeserializeLookup(Of List(Of MedicalHome))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MedicalHomes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMedicalHomes) = TormevoDateTime.Now
            End If

            Return Me.m_MedicalHomes
        End Get
        Set(value As IList(Of MedicalHome))
            Me.m_MedicalHomes = value
        End Set
    End Property

    Private m_BioChemicalReferralSources As IList(Of BioChemicalReferralSource)
    ''' <summary>
    ''' Timed "BioChemicalReferralSources" lookup.
    ''' </summary>
    <DataMember()> Public Property BioChemicalReferralSources As IList(Of BioChemicalReferralSource)
        Get
            If Me.m_BioChemicalReferralSources Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBioChemicalReferralSources) > m_RefreshTimeLimit Then
                Me.m_BioChemicalReferralSources = DeserializeLookup(Of List(Of BioChemicalReferralSource))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BioChemicalReferralSources"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBioChemicalReferralSources) = TormevoDateTime.Now
            End If
            Return Me.m_BioChemicalReferralSources
        End Get
        Set(value As IList(Of BioChemicalReferralSource))
            Me.m_BioChemicalReferralSources = value
        End Set
    End Property

    Private m_BloodworkExemptReasons As IList(Of BloodworkExemptReason)
    ''' <summary>
    ''' Timed "BloodworkExemptReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property BloodworkExemptReasons As IList(Of BloodworkExemptReason)

        Get
            If Me.m_BloodworkExemptReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBloodworkExemptReasons) > m_RefreshTimeLimit Then
                Me.m_BloodworkExemptReasons = DeserializeLookup(Of List(Of BloodworkExemptReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BloodworkExemptReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBloodworkExemptReasons) = TormevoDateTime.Now
            End If
            Return Me.m_BloodworkExemptReasons
        End Get
        Set(value As IList(Of BloodworkExemptReason))
            Me.m_BloodworkExemptReasons = value
        End Set
    End Property

    Private m_BloodworkDeferredReasons As IList(Of BloodworkDeferredReason)
    ''' <summary>
    ''' Timed "BloodworkDeferredReasons" lookup, with a clock entry separate from the exempt reasons
    ''' above.
    ''' </summary>
    <DataMember()> Public Property BloodworkDeferredReasons As IList(Of BloodworkDeferredReason)
        Get
            If Me.m_BloodworkDeferredReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBloodworkDeferredReasons) > m_RefreshTimeLimit Then
                Me.m_BloodworkDeferredReasons = DeserializeLookup(Of List(Of BloodworkDeferredReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BloodworkDeferredReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBloodworkDeferredReasons) = TormevoDateTime.Now
            End If
            Return Me.m_BloodworkDeferredReasons
        End Get
        Set(value As IList(Of BloodworkDeferredReason))
            Me.m_BloodworkDeferredReasons = value
        End Set
    End Property

    Private m_HeightWeightDeferredReasons As IList(Of HeightWeightDeferredReason)
    ''' <summary>
    ''' Timed "HeightWeightDeferredReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property HeightWeightDeferredReasons As IList(Of HeightWeightDeferredReason)
        Get
            If Me.m_HeightWeightDeferredReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctHeightWeightDeferredReasons) > m_RefreshTimeLimit Then
                Me.m_HeightWeightDeferredReasons = DeserializeLookup(Of List(Of HeightWeightDeferredReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HeightWeightDeferredReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctHeightWeightDeferredReasons) = TormevoDateTime.Now
            End If
            Return Me.m_HeightWeightDeferredReasons
        End Get
        Set(value As IList(Of HeightWeightDeferredReason))
            Me.m_HeightWeightDeferredReasons = value
        End Set
    End Property

    Private m_ProofOfPregnancy As IList(Of ProofOfPregnancy)
    ''' <summary>
    ''' Timed "ProofOfPregnancy" lookup; the property name is singular although it holds a list.
    ''' </summary>
    <DataMember()> Public Property ProofOfPregnancy As IList(Of ProofOfPregnancy)
        Get
            If Me.m_ProofOfPregnancy Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctProofOfPregnancy) > m_RefreshTimeLimit Then
                Me.m_ProofOfPregnancy = DeserializeLookup(Of List(Of ProofOfPregnancy))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ProofOfPregnancy"))
                m_ConfigurationTablesList(ConfigurationEntities.ctProofOfPregnancy) = TormevoDateTime.Now
            End If
            Return Me.m_ProofOfPregnancy
        End Get
        Set(value As IList(Of ProofOfPregnancy))
            Me.m_ProofOfPregnancy = value
        End Set
    End Property

    Private m_ResidenceProofs As IList(Of ResidenceProof)
    ''' <summary>
    ''' Timed "ResidenceProofs" lookup.
    ''' </summary>
    <DataMember()> Public Property ResidenceProofs As IList(Of ResidenceProof)
        Get
            If Me.m_ResidenceProofs Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctResidenceProofs) > m_RefreshTimeLimit Then
                Me.m_ResidenceProofs = DeserializeLookup(Of List(Of ResidenceProof))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ResidenceProofs"))
                m_ConfigurationTablesList(ConfigurationEntities.ctResidenceProofs) = TormevoDateTime.Now
            End If
            Return Me.m_ResidenceProofs
        End Get
        Set(value As IList(Of ResidenceProof))
            Me.m_ResidenceProofs = value
        End Set
    End Property

    Private m_BreastFeedingComplications As IList(Of BreastFeedingComplication)
    ''' <summary>
    ''' Timed "BreastFeedingComplications" lookup.
    ''' </summary>
    <DataMember()> Public Property BreastFeedingComplications As IList(Of BreastFeedingComplication)
        Get
            If Me.m_BreastFeedingComplications Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastFeedingComplications) > m_RefreshTimeLimit Then
                Me.m_BreastFeedingComplications = DeserializeLookup(Of List(Of BreastFeedingComplication))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastFeedingComplications"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastFeedingComplications) = TormevoDateTime.Now
            End If
            Return Me.m_BreastFeedingComplications
        End Get
        Set(value As IList(Of BreastFeedingComplication))
            Me.m_BreastFeedingComplications = value
        End Set
    End Property

    Private m_LaborMedications As IList(Of LaborMedication)
    ''' <summary>
    ''' Timed "LaborMedications" lookup aged by ctLaborMedications.
    ''' </summary>
    <DataMember()> Public Property LaborMedications As IList(Of LaborMedication)
        Get
            If Me.m_LaborMedications Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctLaborMedications) > m_RefreshTimeLimit Then
                Me.m_LaborMedications = DeserializeLookup(Of List(Of LaborMedication))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("LaborMedications"))
                m_ConfigurationTablesList(ConfigurationEntities.ctLaborMedications) = TormevoDateTime.Now
            End If
            Return Me.m_LaborMedications
        End Get
        Set(value As IList(Of LaborMedication))
            Me.m_LaborMedications = value
        End Set
    End Property

    Private m_NutritionEducationStatuses As IList(Of Lookup.NutritionEducationStatus)
    ''' <summary>
    ''' Untimed list of Lookup.NutritionEducationStatus, qualified with the namespace to select that
    ''' type by name.
    ''' </summary>
    <DataMember()> Public Property NutritionEducationStatuses As IList(Of Lookup.NutritionEducationStatus)
        Get
            If Me.m_NutritionEducationStatuses Is Nothing Then
                Me.m_NutritionEducationStatuses = DeserializeLookup(Of List(Of Lookup.NutritionEducationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NutritionEducationStatuses"))
            End If

            Return Me.m_NutritionEducationStatuses
        End Get
        Set(value As IList(Of Lookup.NutritionEducationStatus))
            Me.m_NutritionEducationStatuses = value
        End Set
    End Property

    Private m_NutritionalEducationRefusedReasons As IList(Of NutritionalEducationRefusedReason)
    ''' <summary>
    ''' Timed "NutritionalEducationRefusedReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property NutritionalEducationRefusedReasons As IList(Of NutritionalEducationRefusedReason)
        Get
            If Me.m_NutritionalEducationRefusedReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctNutritionalEducationRefusedReasons) > m_RefreshTimeLimit Then
                Me.m_NutritionalEducationRefusedReasons = DeserializeLookup(Of List(Of NutritionalEducationRefusedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NutritionalEducationRefusedReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctNutritionalEducationRefusedReasons) = TormevoDateTime.Now
            End If
            Return Me.m_NutritionalEducationRefusedReasons
        End Get
        Set(value As IList(Of NutritionalEducationRefusedReason))
            Me.m_NutritionalEducationRefusedReasons = value
        End Set
    End Property

    Private m_NutritionEducationTypes As IList(Of Lookup.NutritionEducationType)
    ''' <summary>
    ''' Untimed list of Lookup.NutritionEducationType under the key "NutritionEducationTypes".
    ''' </summary>
    <DataMember()> Public Property NutritionEducationTypes As IList(Of Lookup.NutritionEducationType)

        Get
            If Me.m_NutritionEducationTypes Is Nothing Then
                Me.m_NutritionEducationTypes = DeserializeLookup(Of List(Of Lookup.NutritionEducationType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NutritionEducationTypes"))
            End If

            Return Me.m_NutritionEducationTypes
        End Get
        Set(value As IList(Of Lookup.NutritionEducationType))
            Me.m_NutritionEducationTypes = value
        End Set
    End Property

    Private m_BreastPumpIssuanceReasons As IList(Of BreastPumpIssuanceReason)
    ''' <summary>
    ''' Timed "BreastPumpIssuanceReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property BreastPumpIssuanceReasons As IList(Of BreastPumpIssuanceReason)
        Get
            If Me.m_BreastPumpIssuanceReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastPumpIssuanceReasons) > m_RefreshTimeLimit Then
                Me.m_BreastPumpIssuanceReasons = DeserializeLookup(Of List(Of BreastPumpIssuanceReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastPumpIssuanceReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastPumpIssuanceReasons) = TormevoDateTime.Now
            End If
            Return Me.m_BreastPumpIssuanceReasons
        End Get
        Set(value As IList(Of BreastPumpIssuanceReason))
            Me.m_BreastPumpIssuanceReasons = value
        End Set
    End Property

    Private m_TransactionTypes As IList(Of TransactionType)
    ''' <summary>
    ''' Untimed "TransactionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property TransactionTypes As IList(Of TransactionType)

        Get
            If Me.m_TransactionTypes Is Nothing Then
                Me.m_TransactionTypes = DeserializeLookup(Of List(Of TransactionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("TransactionTypes"))
            End If

            Return Me.m_TransactionTypes
        End Get
        Set(value As IList(Of TransactionType))
            Me.m_TransactionTypes = value
        End Set
    End Property

    Private m_PhysicalActivity As IList(Of PhysicalActivity)
    ''' <summary>
    ''' Timed "PhysicalActivity" lookup whose clock entry is ctPhysicalActivityTable rather than a
    ''' name matching the property.
    ''' </summary>
    <DataMember()> Public Property PhysicalActivity As IList(Of PhysicalActivity)
        Get
            If Me.m_PhysicalActivity Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPhysicalActivityTable) > m_RefreshTimeLimit Then
                Me.m_PhysicalActivity = DeserializeLookup(Of List(Of PhysicalActivity))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PhysicalActivity"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPhysicalActivityTable) = TormevoDateTime.Now
            End If
            Return Me.m_PhysicalActivity
        End Get
        Set(value As IList(Of PhysicalActivity))
            Me.m_PhysicalActivity = value
        End Set
    End Property

    Private m_TVVideoViewing As IList(Of TVVideoViewing)
    ''' <summary>
    ''' Timed "TVVideoViewing" lookup.
    ''' </summary>
    <DataMember()> Public Property TVVideoViewing As IList(Of TVVideoViewing)
        Get
            If Me.m_TVVideoViewing Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctTVVideoViewing) > m_RefreshTimeLimit Then
                Me.m_TVVideoViewing = DeserializeLookup(Of List(Of TVVideoViewing))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("TVVideoViewing"))
                m_ConfigurationTablesList(ConfigurationEntities.ctTVVideoViewing) = TormevoDateTime.Now
            End If
            Return Me.m_TVVideoViewing
        End Get
        Set(value As IList(Of TVVideoViewing))
            Me.m_TVVideoViewing = value
        End Set
    End Property

    Private m_PriorityLevels As IList(Of PriorityLevel)
    ''' <summary>
    ''' Untimed "PriorityLevels" lookup.
    ''' </summary>
    <DataMember()> Public Property PriorityLevels As IList(Of PriorityLevel)

        Get
            If Me.m_PriorityLevels Is Nothing Then
                Me.m_PriorityLevels = DeserializeLookup(Of List(Of PriorityLevel))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PriorityLevels"))
            End If

            Return Me.m_PriorityLevels
        End Get
        Set(value As IList(Of PriorityLevel))
            Me.m_PriorityLevels = value
        End Set
    End Property

    Private m_UnitOfMeasures As IList(Of UnitOfMeasure)
    ''' <summary>
    ''' Refreshes through UpdateItems instead of an inline check: when ctUnitOfMeasure is stale or
    ''' the field is Nothing, the result is whatever SynchronizeItems builds from the old and
    ''' freshly fetched lists.
    ''' </summary>
    <DataMember()> Public Property UnitOfMeasures As IList(Of UnitOfMeasure)

        Get
            ' Assigning on every read is harmless when the list is current, because UpdateItems
            ' then hands back the same oldItems reference.
            Me.m_UnitOfMeasures = Me.UpdateItems(ConfigurationEntities.ctUnitOfMeasure, Me.m_UnitOfMeasures)
            Return Me.m_UnitOfMeasures
        End Get
        Set(value As IList(Of UnitOfMeasure))
            Me.m_UnitOfMeasures = value
        End Set
    End Property

    Private m_RiskTypes As IList(Of RiskType)
    ''' <summary>
    ''' Untimed "RiskTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property RiskTypes As IList(Of RiskType)

        Get
            If Me.m_RiskTypes Is Nothing Then
                Me.m_RiskTypes = DeserializeLookup(Of List(Of RiskType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("RiskTypes"))
            End If

            Return Me.m_RiskTypes
        End Get
        Set(value As IList(Of RiskType))
            Me.m_RiskTypes = value

        End Set
    End Property

    Private m_ImmunizationStatuses As IList(Of ImmunizationStatus)
    ''' <summary>
    ''' Untimed "ImmunizationStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ImmunizationStatuses As IList(Of ImmunizationStatus)
        Get
            If Me.m_ImmunizationStatuses Is Nothing Then
                Me.m_ImmunizationStatuses = DeserializeLookup(Of List(Of ImmunizationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ImmunizationStatuses"))
            End If

            Return Me.m_ImmunizationStatuses
        End Get
        Set(value As IList(Of ImmunizationStatus))
            Me.m_ImmunizationStatuses = value
        End Set
    End Property

    Private m_GrowthChartTypes As IList(Of GrowthChartType)
    ''' <summary>
    ''' Untimed "GrowthChartTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property GrowthChartTypes As IList(Of GrowthChartType)
        Get
            If Me.m_GrowthChartTypes Is Nothing Then
                Me.m_GrowthChartTypes = DeserializeLookup(Of List(Of GrowthChartType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("GrowthChartTypes"))
            End If

            Return Me.m_GrowthChartTypes
        End Get
        Set(value As IList(Of GrowthChartType))
            Me.m_GrowthChartTypes = value
        End Set
    End Property

    Private m_FormulaGivenAmount As IList(Of FormulaGivenAmount)
    ''' <summary>
    ''' Untimed "FormulaGivenAmount" lookup, named in the singular but holding a list.
    ''' </summary>
    <DataMember()> Public Property FormulaGivenAmount As IList(Of FormulaGivenAmount)

        Get
            If Me.m_FormulaGivenAmount Is Nothing Then
                Me.m_FormulaGivenAmount = DeserializeLookup(Of List(Of FormulaGivenAmount))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FormulaGivenAmount"))
            End If

            Return Me.m_FormulaGivenAmount
        End Get
        Set(value As IList(Of FormulaGivenAmount))
            Me.m_FormulaGivenAmount = value

        End Set
    End Property

    Private m_RiskAgeCategories As IList(Of RiskAgeCategory)
    ''' <summary>
    ''' Untimed "RiskAgeCategories" lookup.
    ''' </summary>
    <DataMember()> Public Property RiskAgeCategories As IList(Of RiskAgeCategory)

        Get
            If Me.m_RiskAgeCategories Is Nothing Then
                Me.m_RiskAgeCategories = DeserializeLookup(Of List(Of RiskAgeCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("RiskAgeCategories"))
            End If

            Return Me.m_RiskAgeCategories
        End Get
        Set(value As IList(Of RiskAgeCategory))
            Me.m_RiskAgeCategories = value

        End Set
    End Property

    Private m_FoodAgeCategories As IList(Of FoodAgeCategory)
    ''' <summary>
    ''' Untimed "FoodAgeCategories" lookup.
    ''' </summary>
    <DataMember()> Public Property FoodAgeCategories As IList(Of FoodAgeCategory)
        Get
            If Me.m_FoodAgeCategories Is Nothing Then
                Me.m_FoodAgeCategories = DeserializeLookup(Of List(Of FoodAgeCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FoodAgeCategories"))
            End If

            Return Me.m_FoodAgeCategories
        End Get
        Set(value As IList(Of FoodAgeCategory))
            Me.m_FoodAgeCategories = value
        End Set
    End Property

    Private m_ManufacturerTypes As IList(Of ManufacturerType)
    ''' <summary>
    ''' Timed "ManufacturerTypes" lookup aged by ctManufacturerTypes.
    ''' </summary>
    <DataMember()> Public Property ManufacturerTypes As IList(Of ManufacturerType)
        Get
            If Me.m_ManufacturerTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctManufacturerTypes) > m_RefreshTimeLimit Then
                Me.m_ManufacturerTypes = DeserializeLookup(Of List(Of ManufacturerType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ManufacturerTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctManufacturerTypes) = TormevoDateTime.Now
            End If
            Return Me.m_ManufacturerTypes
        End Get
        Set(value As IList(Of ManufacturerType))
            Me.m_ManufacturerTypes = value
        End Set
    End Property

    Private m_SurveyDistributionSystems As IList(Of SurveyDistributionSystem)
    ''' <summary>
    ''' Timed "SurveyDistributionSystems" lookup.
    ''' </summary>
    <DataMember()> Public Property SurveyDistributionSystems As IList(Of SurveyDistributionSystem)

        Get
            If Me.m_SurveyDistributionSystems Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctSurveyDistributionSystems) > m_RefreshTimeLimit Then
                Me.m_SurveyDistributionSystems = DeserializeLookup(Of List(Of SurveyDistributionSystem))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SurveyDistributionSystems"))
                m_ConfigurationTablesList(ConfigurationEntities.ctSurveyDistributionSystems) = TormevoDateTime.Now
            End If
            Return Me.m_SurveyDistributionSystems
        End Get
        Set(value As IList(Of SurveyDistributionSystem))
            Me.m_SurveyDistributionSystems = value
        End Set
    End Property

    Private m_PhoneTypes As IList(Of Lookup.PhoneType)
    ''' <summary>
    ''' Timed list of Lookup.PhoneType under "PhoneTypes".
    ''' </summary>
    <DataMember()> Public Property PhoneTypes As IList(Of Lookup.PhoneType)
        Get
            If Me.m_PhoneTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPhoneTypes) > m_RefreshTimeLimit Then
                Me.m_PhoneTypes = DeserializeLookup(Of List(Of Lookup.PhoneType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PhoneTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPhoneTypes) = TormevoDateTime.Now
            End If
            Return Me.m_PhoneTypes
        End Get
        Set(value As IList(Of Lookup.PhoneType))
            Me.m_PhoneTypes = value
        End Set
    End Property

    Private m_FICreationStatuses As IList(Of FICreationStatus)
    ''' <summary>
    ''' Untimed "FICreationStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property FICreationStatuses As IList(Of FICreationStatus)
        Get
            If Me.m_FICreationStatuses Is Nothing Then
                Me.m_FICreationStatuses = DeserializeLookup(Of List(Of FICreationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FICreationStatuses"))
            End If

            Return Me.m_FICreationStatuses
        End Get
        Set(value As IList(Of FICreationStatus))
            Me.m_FICreationStatuses = value
        End Set
    End Property

    Private m_ReferralRefusedReason As IList(Of ReferralRefusedReason)
    ''' <summary>
    ''' Timed "ReferralRefusedReason" lookup.
    ''' </summary>
    <DataMember()> Public Property ReferralRefusedReason As IList(Of ReferralRefusedReason)
        Get
            If Me.m_ReferralRefusedReason Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctReferralRefusedReason) > m_RefreshTimeLimit Then
                Me.m_ReferralRefusedReason = DeserializeLookup(Of List(Of ReferralRefusedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ReferralRefusedReason"))
                m_ConfigurationTablesList(ConfigurationEntities.ctReferralRefusedReason) = TormevoDateTime.Now
            End If
            Return Me.m_ReferralRefusedReason
        End Get
        Set(value As IList(Of ReferralRefusedReason))
            Me.m_ReferralRefusedReason = value
        End Set
    End Property

    Private m_ChildCertificationAgeCategory As IList(Of ChildCertificationAgeCategory)
    ''' <summary>
    ''' Timed lookup whose property and service key are "ChildCertificationAgeCategories" while the
    ''' field and clock entry use the singular ChildCertificationAgeCategory; RequestRefreshLookup
    ''' matches on the plural property name.
    ''' </summary>
    <DataMember()> Public Property ChildCertificationAgeCategories As IList(Of ChildCertificationAgeCategory)

        Get
            If Me.m_ChildCertificationAgeCategory Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctChildCertificationAgeCategory) > m_RefreshTimeLimit Then
                Me.m_ChildCertificationAgeCategory = DeserializeLookup(Of List(Of ChildCertificationAgeCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ChildCertificationAgeCategories"))
                m_ConfigurationTablesList(ConfigurationEntities.ctChildCertificationAgeCategory) = TormevoDateTime.Now
            End If
            Return Me.m_ChildCertificationAgeCategory
        End Get
        Set(value As IList(Of ChildCertificationAgeCategory))
            Me.m_ChildCertificationAgeCategory = value
        End Set
    End Property

    Private m_ReferralResult As IList(Of ReferralResult)
    ''' <summary>
    ''' Untimed "ReferralResult" lookup.
    ''' </summary>
    <DataMember()> Public Property ReferralResult As IList(Of ReferralResult)
        Get
            If Me.m_ReferralResult Is Nothing Then
                Me.m_ReferralResult = DeserializeLookup(Of List(Of ReferralResult))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ReferralResult"))
            End If

            Return Me.m_ReferralResult
        End Get
        Set(value As IList(Of ReferralResult))
            Me.m_ReferralResult = value
        End Set
    End Property

    Private m_ReferralType As IList(Of Lookup.ReferralType)
    ''' <summary>
    ''' Untimed list of Lookup.ReferralType.
    ''' </summary>
    <DataMember()> Public Property ReferralType As IList(Of Lookup.ReferralType)
        Get
            If Me.m_ReferralType Is Nothing Then
                Me.m_ReferralType = DeserializeLookup(Of List(Of Lookup.ReferralType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ReferralType"))
            End If

            Return Me.m_ReferralType
        End Get
        Set(value As IList(Of Lookup.ReferralType))
            Me.m_ReferralType = value
        End Set
    End Property

    Private m_JournalActivity As IList(Of JournalActivity)
    ''' <summary>
    ''' Untimed "JournalActivity" lookup.
    ''' </summary>
    <DataMember()> Public Property JournalActivity As IList(Of JournalActivity)
        Get
            If Me.m_JournalActivity Is Nothing Then
                Me.m_JournalActivity = DeserializeLookup(Of List(Of JournalActivity))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("JournalActivity"))
            End If

            Return Me.m_JournalActivity
        End Get
        Set(value As IList(Of JournalActivity))
            Me.m_JournalActivity = value
        End Set
    End Property

    Private m_DeactivateReason As IList(Of DeactivateReason)
    ''' <summary>
    ''' Timed "DeactivateReason" lookup aged by ctDeactivateReason.
    ''' </summary>
    <DataMember()> Public Property DeactivateReason As IList(Of DeactivateReason)

        Get
            If Me.m_DeactivateReason Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctDeactivateReason) > m_RefreshTimeLimit Then
                Me.m_DeactivateReason = DeserializeLookup(Of List(Of DeactivateReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("DeactivateReason"))
                m_ConfigurationTablesList(ConfigurationEntities.ctDeactivateReason) = TormevoDateTime.Now
            End If
            Return Me.m_DeactivateReason
        End Get
        Set(value As IList(Of DeactivateReason))
            Me.m_DeactivateReason = value
        End Set
    End Property

    Private m_CarePlanGoalOutcomes As IList(Of CarePlanGoalOutcome)
    ''' <summary>
    ''' Timed "CarePlanGoalOutcomes" lookup.
    ''' </summary>
    <DataMember()> Public Property CarePlanGoalOutcomes As IList(Of CarePlanGoalOutcome)
        Get
            If Me.m_CarePlanGoalOutcomes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCarePlanGoalOutcomes) > m_RefreshTimeLimit Then
                Me.m_CarePlanGoalOutcomes = DeserializeLookup(Of List(Of CarePlanGoalOutcome))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CarePlanGoalOutcomes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCarePlanGoalOutcomes) = TormevoDateTime.Now
            End If
            Return Me.m_CarePlanGoalOutcomes
        End Get
        Set(value As IList(Of CarePlanGoalOutcome))
            Me.m_CarePlanGoalOutcomes = value
        End Set
    End Property

    Private m_IssuanceFrequency As IList(Of IssuanceFrequency)
    ''' <summary>
    ''' Untimed "IssuanceFrequency" lookup.
    ''' </summary>
    <DataMember()> Public Property IssuanceFrequency As IList(Of IssuanceFrequency)
        Get
            If Me.m_IssuanceFrequency Is Nothing Then
                Me.m_IssuanceFrequency = DeserializeLookup(Of List(Of IssuanceFrequency))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("IssuanceFrequency"))
            End If

            Return Me.m_IssuanceFrequency
        End Get
        Set(value As IList(Of IssuanceFrequency))
            Me.m_IssuanceFrequency = value
        End Set
    End Property

    Private m_BreastfeedingTopics As IList(Of BreastfeedingTopic)
    ''' <summary>
    ''' Timed "BreastfeedingTopics" lookup.
    ''' </summary>
    <DataMember()> Public Property BreastfeedingTopics As IList(Of BreastfeedingTopic)
        Get
            If Me.m_BreastfeedingTopics Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastfeedingTopics) > m_RefreshTimeLimit Then
                Me.m_BreastfeedingTopics = DeserializeLookup(Of List(Of BreastfeedingTopic))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastfeedingTopics"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastfeedingTopics) = TormevoDateTime.Now
            End If
            Return Me.m_BreastfeedingTopics
        End Get
        Set(value As IList(Of BreastfeedingTopic))
            Me.m_BreastfeedingTopics = value
        End Set
    End Property

    Private m_MaterialGivens As IList(Of MaterialGiven)
    ''' <summary>
    ''' Timed "MaterialGivens" lookup.
    ''' </summary>
    <DataMember()> Public Property MaterialGivens As IList(Of MaterialGiven)
        Get
            If Me.m_MaterialGivens Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMaterialGivens) > m_RefreshTimeLimit Then
                Me.m_MaterialGivens = DeserializeLookup(Of List(Of MaterialGiven))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MaterialGivens"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMaterialGivens) = TormevoDateTime.Now
            End If
            Return Me.m_MaterialGivens
        End Get
        Set(value As IList(Of MaterialGiven))
            Me.m_MaterialGivens = value
        End Set
    End Property

    Private m_BreastFeedingPeerCounselingContactLocations As IList(Of BreastFeedingPeerCounselingContactLocation)
    ''' <summary>
    ''' Timed "BreastFeedingPeerCounselingContactLocations" lookup.
    ''' </summary>
    <DataMember()> Public Property BreastFeedingPeerCounselingContactLocations As IList(Of BreastFeedingPeerCounselingContactLocation)
        Get
            If Me.m_BreastFeedingPeerCounselingContactLocations Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastFeedingPeerCounselingContactLocations) > m_RefreshTimeLimit Then
                Me.m_BreastFeedingPeerCounselingContactLocations = DeserializeLookup(Of List(Of BreastFeedingPeerCounselingContactLocation))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastFeedingPeerCounselingContactLocations"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastFeedingPeerCounselingContactLocations) = TormevoDateTime.Now
            End If
            Return Me.m_BreastFeedingPeerCounselingContactLocations
        End Get
        Set(value As IList(Of BreastFeedingPeerCounselingContactLocation))
            Me.m_BreastFeedingPeerCounselingContactLocations = value
        End Set
    End Property

    Private m_BreastFeedingPeerCounselingContactTypes As IList(Of BreastFeedingPeerCounselingContactType)
    ''' <summary>
    ''' Timed "BreastFeedingPeerCounselingContactTypes" lookup, stamped separately from the contact
    ''' locations.
    ''' </summary>
    <DataMember()> Public Property BreastFeedingPeerCounselingContactTypes As IList(Of BreastFeedingPeerCounselingContactType)

        Get
            If Me.m_BreastFeedingPeerCounselingContactTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctBreastFeedingPeerCounselingContactTypes) > m_RefreshTimeLimit Then
                Me.m_BreastFeedingPeerCounselingContactTypes = DeserializeLookup(Of List(Of BreastFeedingPeerCounselingContactType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastFeedingPeerCounselingContactTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctBreastFeedingPeerCounselingContactTypes) = TormevoDateTime.Now
            End If
            Return Me.m_BreastFeedingPeerCounselingContactTypes
        End Get
        Set(value As IList(Of BreastFeedingPeerCounselingContactType))
            Me.m_BreastFeedingPeerCounselingContactTypes = value
        End Set
    End Property

    Private m_QuestionTypes As IList(Of QuestionType)
    ''' <summary>
    ''' Untimed "QuestionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property QuestionTypes As IList(Of QuestionType)
        Get
            If Me.m_QuestionTypes Is Nothing Then
                Me.m_QuestionTypes = DeserializeLookup(Of List(Of QuestionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("QuestionTypes"))
            End If

            Return Me.m_QuestionTypes
        End Get
        Set(value As IList(Of QuestionType))
            Me.m_QuestionTypes = value
        End Set
    End Property

    Private m_DietaryAgeCategories As IList(Of DietaryAgeCategory)
    ''' <summary>
    ''' Untimed "DietaryAgeCategories" lookup.
    ''' </summary>
    <DataMember()> Public Property DietaryAgeCategories As IList(Of DietaryAgeCategory)

        Get
            If Me.m_DietaryAgeCategories Is Nothing Then
                Me.m_DietaryAgeCategories = DeserializeLookup(Of List(Of DietaryAgeCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("DietaryAgeCategories"))
            End If

            Return Me.m_DietaryAgeCategories
        End Get
        Set(value As IList(Of DietaryAgeCategory))
            Me.m_DietaryAgeCategories = value
        End Set
    End Property

    Private m_Methods As IList(Of Method)
    ''' <summary>
    ''' Untimed list of Method items under "Methods"; this is a data property and has nothing to do
    ''' with reflection.
    ''' </summary>
    <DataMember()> Public Property Methods As IList(Of Method)

        Get
            If Me.m_Methods Is Nothing Then
                Me.m_Methods = DeserializeLookup(Of List(Of Method))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("Methods"))
            End If

            Return Me.m_Methods
        End Get
        Set(value As IList(Of Method))
            Me.m_Methods = value
        End Set
    End Property

    Private m_CertificationTerminationReasons As IList(Of CertificationTerminationReason)
    ''' <summary>
    ''' Timed "CertificationTerminationReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property CertificationTerminationReasons As IList(Of CertificationTerminationReason)
        Get
            If Me.m_CertificationTerminationReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCertificationTerminationReasons) > m_RefreshTimeLimit Then
                Me.m_CertificationTerminationReasons = DeserializeLookup(Of List(Of CertificationTerminationReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CertificationTerminationReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCertificationTerminationReasons) = TormevoDateTime.Now
            End If
            Return Me.m_CertificationTerminationReasons
        End Get
        Set(value As IList(Of CertificationTerminationReason))
            Me.m_CertificationTerminationReasons = value
        End Set
    End Property

    Private m_CertificationReinstatementReasons As IList(Of CertificationReinstatementReason)
    ''' <summary>
    ''' Timed "CertificationReinstatementReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property CertificationReinstatementReasons As IList(Of CertificationReinstatementReason)
        Get
            If Me.m_CertificationReinstatementReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCertificationReinstatementReasons) > m_RefreshTimeLimit Then
                Me.m_CertificationReinstatementReasons = DeserializeLookup(Of List(Of CertificationReinstatementReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CertificationReinstatementReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCertificationReinstatementReasons) = TormevoDateTime.Now
            End If
            Return Me.m_CertificationReinstatementReasons
        End Get
        Set(value As IList(Of CertificationReinstatementReason))
            Me.m_CertificationReinstatementReasons = value
        End Set
    End Property

    Private m_AlertTemplates As IList(Of AlertTemplate)
    ''' <summary>
    ''' Timed "AlertTemplates" lookup aged by ctAlertTemplates.
    ''' </summary>
    <DataMember()> Public Property AlertTemplates As IList(Of AlertTemplate)

        Get
            If Me.m_AlertTemplates Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctAlertTemplates) > m_RefreshTimeLimit Then
                Me.m_AlertTemplates = DeserializeLookup(Of List(Of AlertTemplate))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AlertTemplates"))
                m_ConfigurationTablesList(ConfigurationEntities.ctAlertTemplates) = TormevoDateTime.Now
            End If
            Return Me.m_AlertTemplates
        End Get
        Set(value As IList(Of AlertTemplate))
            Me.m_AlertTemplates = value
        End Set
    End Property

    Private m_SystemAlerts As IList(Of Lookup.SystemAlert)
    ''' <summary>
    ''' Untimed list of Lookup.SystemAlert.
    ''' </summary>
    <DataMember()> Public Property SystemAlerts As IList(Of Lookup.SystemAlert)

        Get
            If Me.m_SystemAlerts Is Nothing Then
                Me.m_SystemAlerts = DeserializeLookup(Of List(Of Lookup.SystemAlert))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SystemAlerts"))
            End If

            Return Me.m_SystemAlerts
        End Get
        Set(value As IList(Of Lookup.SystemAlert))
            Me.m_SystemAlerts = value
        End Set
    End Property

    Private m_RiskFactorAssignmentTypes As IList(Of RiskFactorAssignmentType)
    ''' <summary>
    ''' Untimed "RiskFactorAssignmentTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property RiskFactorAssignmentTypes As IList(Of RiskFactorAssignmentType)

        Get
            If Me.m_RiskFactorAssignmentTypes Is Nothing Then
                Me.m_RiskFactorAssignmentTypes = DeserializeLookup(Of List(Of RiskFactorAssignmentType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("RiskFactorAssignmentTypes"))
            End If

            Return Me.m_RiskFactorAssignmentTypes
        End Get
        Set(value As IList(Of RiskFactorAssignmentType))
            Me.m_RiskFactorAssignmentTypes = value
        End Set
    End Property

    Private m_VerbalAlternateFormats As IList(Of VerbalAlternateFormat)
    ''' <summary>
    ''' Timed "VerbalAlternateFormats" lookup.
    ''' </summary>
    <DataMember()> Public Property VerbalAlternateFormats As IList(Of VerbalAlternateFormat)

        Get
            If Me.m_VerbalAlternateFormats Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVerbalAlternateFormats) > m_RefreshTimeLimit Then
                Me.m_VerbalAlternateFormats = DeserializeLookup(Of List(Of VerbalAlternateFormat))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VerbalAlternateFormats"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVerbalAlternateFormats) = TormevoDateTime.Now
            End If
            Return Me.m_VerbalAlternateFormats
        End Get
        Set(value As IList(Of VerbalAlternateFormat))
            Me.m_VerbalAlternateFormats = value

        End Set
    End Property


    Private m_MedicalReasons As IList(Of MedicalReason)
    ''' <summary>
    ''' Timed "MedicalReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property MedicalReasons As IList(Of MedicalReason)

        Get
            If Me.m_MedicalReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMedicalReasons) > m_RefreshTimeLimit Then
                Me.m_MedicalReasons = DeserializeLookup(Of List(Of MedicalReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MedicalReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMedicalReasons) = TormevoDateTime.Now
            End If
            Return Me.m_MedicalReasons
        End Get
        Set(value As IList(Of MedicalReason))
            Me.m_MedicalReasons = value
        End Set
    End Property

    Private m_LengthWeightReferralSources As IList(Of LengthWeightReferralSource)
    ''' <summary>
    ''' Timed "LengthWeightReferralSources" lookup.
    ''' </summary>
    <DataMember()> Public Property LengthWeightReferralSources As IList(Of LengthWeightReferralSource)
        Get
            If Me.m_LengthWeightReferralSources Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctLengthWeightReferralSources) > m_RefreshTimeLimit Then
                Me.m_LengthWeightReferralSources = DeserializeLookup(Of List(Of LengthWeightReferralSource))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("LengthWeightReferralSources"))
                m_ConfigurationTablesList(ConfigurationEntities.ctLengthWeightReferralSources) = TormevoDateTime.Now
            End If
            Return Me.m_LengthWeightReferralSources
        End Get
        Set(value As IList(Of LengthWeightReferralSource))
            Me.m_LengthWeightReferralSources = value
        End Set
    End Property

    Private m_CheckPositions As IList(Of CheckPosition)
    ''' <summary>
    ''' Untimed "CheckPositions" lookup.
    ''' </summary>
    <DataMember()> Public Property CheckPositions As IList(Of CheckPosition)
        Get
            If Me.m_CheckPositions Is Nothing Then
                Me.m_CheckPositions = DeserializeLookup(Of List(Of CheckPosition))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CheckPositions"))
            End If
            Return Me.m_CheckPositions
        End Get
        Set(value As IList(Of CheckPosition))
            Me.m_CheckPositions = value
        End Set
    End Property

    Private m_FoodDistributionRules As IList(Of FoodDistributionRule)
    ''' <summary>
    ''' Untimed "FoodDistributionRules" lookup, separate from the timed
    ''' FoodDistributionRuleMaximumQuantityPerFIs list.
    ''' </summary>
    <DataMember()> Public Property FoodDistributionRules As IList(Of FoodDistributionRule)
        Get
            If Me.m_FoodDistributionRules Is Nothing Then
                Me.m_FoodDistributionRules = DeserializeLookup(Of List(Of FoodDistributionRule))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FoodDistributionRules"))
            End If

            Return Me.m_FoodDistributionRules
        End Get
        Set(value As IList(Of FoodDistributionRule))
            Me.m_FoodDistributionRules = value
        End Set
    End Property

    Private m_MaximumQuantityPerFIs As IList(Of MaximumQuantityPerFI)
    ''' <summary>
    ''' Untimed "MaximumQuantityPerFIs" lookup.
    ''' </summary>
    <DataMember()> Public Property MaximumQuantityPerFIs As IList(Of MaximumQuantityPerFI)
        Get
            If Me.m_MaximumQuantityPerFIs Is Nothing Then
                Me.m_MaximumQuantityPerFIs = DeserializeLookup(Of List(Of MaximumQuantityPerFI))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MaximumQuantityPerFIs"))
            End If

            Return Me.m_MaximumQuantityPerFIs
        End Get
        Set(value As IList(Of MaximumQuantityPerFI))
            Me.m_MaximumQuantityPerFIs = value
        End Set
    End Property

    Private m_WICCategories As IList(Of Lookup.WICCategory)
    ''' <summary>
    ''' Untimed list of Lookup.WICCategory.
    ''' </summary>
    <DataMember()> Public Property WICCategories As IList(Of Lookup.WICCategory)
        Get
            If Me.m_WICCategories Is Nothing Then
                Me.m_WICCategories = DeserializeLookup(Of List(Of Lookup.WICCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("WICCategories"))
            End If

            Return Me.m_WICCategories
        End Get
        Set(value As IList(Of Lookup.WICCategory))
            Me.m_WICCategories = value
        End Set
    End Property

    Private m_NavModules As IList(Of NavModule)
    ''' <summary>
    ''' Untimed "NavModules" lookup.
    ''' </summary>
    <DataMember()> Public Property NavModules As IList(Of NavModule)

        Get
            If Me.m_NavModules Is Nothing Then
                Me.m_NavModules = DeserializeLookup(Of List(Of NavModule))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NavModules"))
            End If
            Return Me.m_NavModules
        End Get
        Set(value As IList(Of NavModule))
            Me.m_NavModules = value
        End Set
    End Property

    Private m_LocationTypes As IList(Of LocationType)
    ''' <summary>
    ''' Untimed "LocationTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property LocationTypes As IList(Of LocationType)

        Get
            If Me.m_LocationTypes Is Nothing Then
                Me.m_LocationTypes = DeserializeLookup(Of List(Of LocationType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("LocationTypes"))
            End If

            Return Me.m_LocationTypes
        End Get
        Set(value As IList(Of LocationType))
            Me.m_LocationTypes = value

        End Set
    End Property

    ''' <summary>
    ''' Backing field for the untimed AppPermissionTypes property below, fetched once under the key
    ''' "AppPermissionTypes".
    ''' </summary>
    Private m_AppPermissionTypes As IList(Of AppPermissionType)
    'appPermissionType
    <DataMember()> Public Property AppPermissionTypes As IList(Of AppPermissionType)

        Get
            If Me.m_AppPermissionTypes Is Nothing Then
                Me.m_AppPermissionTypes = DeserializeLookup(Of List(Of AppPermissionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppPermissionTypes"))
            End If

            Return Me.m_AppPermissionTypes
        End Get
        Set(value As IList(Of AppPermissionType))
            Me.m_AppPermissionTypes = value

        End Set
    End Property

    Private m_CommunicationPreferences As IList(Of CommunicationPreference)
    ''' <summary>
    ''' Untimed "CommunicationPreferences" lookup.
    ''' </summary>
    <DataMember()> Public Property CommunicationPreferences As IList(Of CommunicationPreference)

        Get
            If Me.m_CommunicationPreferences Is Nothing Then
                Me.m_CommunicationPreferences = DeserializeLookup(Of List(Of CommunicationPreference))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CommunicationPreferences"))
            End If

            Return Me.m_CommunicationPreferences
        End Get
        Set(value As IList(Of CommunicationPreference))
            Me.m_CommunicationPreferences = value

        End Set
    End Property

    Private m_SystemDefinedVendorAuthorizationSteps As IList(Of SystemDefinedVendorAuthorizationStep)
    ''' <summary>
    ''' Untimed "SystemDefinedVendorAuthorizationSteps" lookup, unlike its user-defined counterpart
    ''' below, which is timed.
    ''' </summary>
    <DataMember()> Public Property SystemDefinedVendorAuthorizationSteps As IList(Of SystemDefinedVendorAuthorizationStep)

        Get
            If Me.m_SystemDefinedVendorAuthorizationSteps Is Nothing Then
                Me.m_SystemDefinedVendorAuthorizationSteps = DeserializeLookup(Of List(Of SystemDefinedVendorAuthorizationStep))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SystemDefinedVendorAuthorizationSteps"))
            End If

            Return Me.m_SystemDefinedVendorAuthorizationSteps
        End Get
        Set(value As IList(Of SystemDefinedVendorAuthorizationStep))
            Me.m_SystemDefinedVendorAuthorizationSteps = value

        End Set
    End Property

    Private m_UserDefinedVendorAuthorizationSteps As IList(Of UserDefinedVendorAuthorizationStep)
    ''' <summary>
    ''' Timed "UserDefinedVendorAuthorizationSteps" lookup aged by
    ''' ctUserDefinedVendorAuthorizationSteps.
    ''' </summary>
    <DataMember()> Public Property UserDefinedVendorAuthorizationSteps As IList(Of UserDefinedVendorAuthorizationStep)

        Get
            If Me.m_UserDefinedVendorAuthorizationSteps Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctUserDefinedVendorAuthorizationSteps) > m_RefreshTimeLimit Then
                Me.m_UserDefinedVendorAuthorizationSteps = DeserializeLookup(Of List(Of UserDefinedVendorAuthorizationStep))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("UserDefinedVendorAuthorizationSteps"))
                m_ConfigurationTablesList(ConfigurationEntities.ctUserDefinedVendorAuthorizationSteps) = TormevoDateTime.Now
            End If

            Return Me.m_UserDefinedVendorAuthorizationSteps
        End Get
        Set(value As IList(Of UserDefinedVendorAuthorizationStep))
            Me.m_UserDefinedVendorAuthorizationSteps = value

        End Set
    End Property

    Private m_VendorAuthorizationStatuses As IList(Of VendorAuthorizationStatus)
    ''' <summary>
    ''' Untimed "VendorAuthorizationStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorAuthorizationStatuses As IList(Of VendorAuthorizationStatus)

        Get
            If Me.m_VendorAuthorizationStatuses Is Nothing Then
                Me.m_VendorAuthorizationStatuses = DeserializeLookup(Of List(Of VendorAuthorizationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorAuthorizationStatuses"))
            End If

            Return Me.m_VendorAuthorizationStatuses
        End Get
        Set(value As IList(Of VendorAuthorizationStatus))
            Me.m_VendorAuthorizationStatuses = value

        End Set

    End Property

    ''' <summary>
    ''' Generic fetch that sends the service T's assembly-qualified type name along with the entity
    ''' set name through GetConfigurationLookup2, deserializes the payload as a List(Of Object), and
    ''' casts each element to T. Any element that is not a T throws InvalidCastException during
    ''' ConvertAll. The result is not cached and has no timestamp.
    ''' </summary>
    Private Function GetLookup(Of T)(EntitySetName As String) As List(Of T)
        Dim lookupObjects = DeserializeLookup(Of List(Of Object))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup2(GetType(T).AssemblyQualifiedName, EntitySetName))

        Return lookupObjects.ConvertAll(Function(o) CType(o, T))
    End Function

    Private m_VendorOwnershipTypes As IList(Of VendorOwnershipType)
    ''' <summary>
    ''' Timed "VendorOwnershipTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorOwnershipTypes As IList(Of VendorOwnershipType)
        Get
            If Me.m_VendorOwnershipTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVendorOwnershipTypes) > m_RefreshTimeLimit Then
                Me.m_VendorOwnershipTypes = DeserializeLookup(Of List(Of VendorOwnershipType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorOwnershipTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVendorOwnershipTypes) = TormevoDateTime.Now
            End If
            Return Me.m_VendorOwnershipTypes
        End Get
        Set(value As IList(Of VendorOwnershipType))
            Me.m_VendorOwnershipTypes = value
        End Set
    End Property

    Private m_VendorStoreTypes As IList(Of VendorStoreType)
    ''' <summary>
    ''' Untimed "VendorStoreTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorStoreTypes As IList(Of VendorStoreType)

        Get
            If Me.m_VendorStoreTypes Is Nothing Then
                Me.m_VendorStoreTypes = DeserializeLookup(Of List(Of VendorStoreType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorStoreTypes"))
            End If

            Return Me.m_VendorStoreTypes
        End Get
        Set(value As IList(Of VendorStoreType))
            Me.m_VendorStoreTypes = value

        End Set
    End Property

    Private m_BreastFeedingStoppedAges As IList(Of BreastFeedingStoppedAge)
    ''' <summary>
    ''' Untimed "BreastFeedingStoppedAges" lookup.
    ''' </summary>
    <DataMember()> Public Property BreastFeedingStoppedAges As IList(Of BreastFeedingStoppedAge)
        Get
            If Me.m_BreastFeedingStoppedAges Is Nothing Then
                Me.m_BreastFeedingStoppedAges = DeserializeLookup(Of List(Of BreastFeedingStoppedAge))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BreastFeedingStoppedAges"))
            End If

            Return Me.m_BreastFeedingStoppedAges
        End Get
        Set(value As IList(Of BreastFeedingStoppedAge))
            Me.m_BreastFeedingStoppedAges = value
        End Set
    End Property

    Private m_SupplementGivenAges As IList(Of SupplementGivenAge)
    ''' <summary>
    ''' Untimed "SupplementGivenAges" lookup.
    ''' </summary>
    <DataMember()> Public Property SupplementGivenAges As IList(Of SupplementGivenAge)
        Get
            If Me.m_SupplementGivenAges Is Nothing Then
                Me.m_SupplementGivenAges = DeserializeLookup(Of List(Of SupplementGivenAge))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SupplementGivenAges"))
            End If

            Return Me.m_SupplementGivenAges
        End Get
        Set(value As IList(Of SupplementGivenAge))
            Me.m_SupplementGivenAges = value
        End Set
    End Property

    Private m_ApplicationInEligibilityReasons As IList(Of ApplicationInEligibilityReason)
    ''' <summary>
    ''' Timed "ApplicationInEligibilityReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property ApplicationInEligibilityReasons As IList(Of ApplicationInEligibilityReason)
        Get
            If Me.m_ApplicationInEligibilityReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctApplicationInEligibilityReasons) > m_RefreshTimeLimit Then
                Me.m_ApplicationInEligibilityReasons = DeserializeLookup(Of List(Of ApplicationInEligibilityReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ApplicationInEligibilityReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctApplicationInEligibilityReasons) = TormevoDateTime.Now
            End If

            Return Me.m_ApplicationInEligibilityReasons
        End Get
        Set(value As IList(Of ApplicationInEligibilityReason))
            Me.m_ApplicationInEligibilityReasons = value
        End Set
    End Property

    Private m_ApplicationStatuses As IList(Of ApplicationStatus)
    ''' <summary>
    ''' Untimed "ApplicationStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ApplicationStatuses As IList(Of ApplicationStatus)
        Get
            If Me.m_ApplicationStatuses Is Nothing Then
                Me.m_ApplicationStatuses = DeserializeLookup(Of List(Of ApplicationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ApplicationStatuses"))
            End If

            Return Me.m_ApplicationStatuses
        End Get
        Set(value As IList(Of ApplicationStatus))
            Me.m_ApplicationStatuses = value
        End Set
    End Property

    Private m_AppointmentAllTemplateApplyOptions As IList(Of AppointmentAllTemplateApplyOption)
    ''' <summary>
    ''' Untimed "AppointmentAllTemplateApplyOptions" lookup.
    ''' </summary>
    <DataMember()> Public Property AppointmentAllTemplateApplyOptions As IList(Of AppointmentAllTemplateApplyOption)
        Get
            If Me.m_AppointmentAllTemplateApplyOptions Is Nothing Then
                Me.m_AppointmentAllTemplateApplyOptions = DeserializeLookup(Of List(Of AppointmentAllTemplateApplyOption))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppointmentAllTemplateApplyOptions"))
            End If

            Return Me.m_AppointmentAllTemplateApplyOptions
        End Get
        Set(value As IList(Of AppointmentAllTemplateApplyOption))
            Me.m_AppointmentAllTemplateApplyOptions = value
        End Set
    End Property

    Private m_AppointmentTemplateDurationTypes As IList(Of Lookup.AppointmentTemplateDurationType)
    ''' <summary>
    ''' Untimed list of Lookup.AppointmentTemplateDurationType.
    ''' </summary>
    <DataMember()> Public Property AppointmentTemplateDurationTypes As IList(Of Lookup.AppointmentTemplateDurationType)
        Get
            If Me.m_AppointmentTemplateDurationTypes Is Nothing Then
                Me.m_AppointmentTemplateDurationTypes = DeserializeLookup(Of List(Of Lookup.AppointmentTemplateDurationType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppointmentTemplateDurationTypes"))
            End If

            Return Me.m_AppointmentTemplateDurationTypes
        End Get
        Set(value As IList(Of Lookup.AppointmentTemplateDurationType))
            Me.m_AppointmentTemplateDurationTypes = value
        End Set
    End Property

    Private m_IncomeFrequencies As IList(Of IncomeFrequency)
    ''' <summary>
    ''' Untimed "IncomeFrequencies" lookup.
    ''' </summary>
    <DataMember()> Public Property IncomeFrequencies As IList(Of IncomeFrequency)
        Get
            If Me.m_IncomeFrequencies Is Nothing Then
                Me.m_IncomeFrequencies = DeserializeLookup(Of List(Of IncomeFrequency))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("IncomeFrequencies"))
            End If

            Return Me.m_IncomeFrequencies
        End Get
        Set(value As IList(Of IncomeFrequency))
            Me.m_IncomeFrequencies = value
        End Set
    End Property

    Private m_TotalIncomeFrequencies As IList(Of TotalIncomeFrequency)
    ''' <summary>
    ''' Untimed "TotalIncomeFrequencies" lookup.
    ''' </summary>
    <DataMember()> Public Property TotalIncomeFrequencies As IList(Of TotalIncomeFrequency)
        Get
            If Me.m_TotalIncomeFrequencies Is Nothing Then
                Me.m_TotalIncomeFrequencies = DeserializeLookup(Of List(Of TotalIncomeFrequency))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("TotalIncomeFrequencies"))
            End If

            Return Me.m_TotalIncomeFrequencies
        End Get
        Set(value As IList(Of TotalIncomeFrequency))
            Me.m_TotalIncomeFrequencies = value
        End Set
    End Property

    Private m_PriceSurveyStatuses As IList(Of PriceSurveyStatus)
    ''' <summary>
    ''' Untimed "PriceSurveyStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property PriceSurveyStatuses As IList(Of PriceSurveyStatus)
        Get
            If Me.m_PriceSurveyStatuses Is Nothing Then
                Me.m_PriceSurveyStatuses = DeserializeLookup(Of List(Of PriceSurveyStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PriceSurveyStatuses"))
            End If

            Return Me.m_PriceSurveyStatuses
        End Get
        Set(value As IList(Of PriceSurveyStatus))
            Me.m_PriceSurveyStatuses = value
        End Set
    End Property

    Private m_InventoryTransferRequestStatuses As IList(Of Lookup.InventoryTransferRequestStatus)
    ''' <summary>
    ''' Untimed list of Lookup.InventoryTransferRequestStatus.
    ''' </summary>
    <DataMember()> Public Property InventoryTransferRequestStatuses As IList(Of Lookup.InventoryTransferRequestStatus)
        Get
            If Me.m_InventoryTransferRequestStatuses Is Nothing Then
                Me.m_InventoryTransferRequestStatuses = DeserializeLookup(Of List(Of Lookup.InventoryTransferRequestStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryTransferRequestStatuses"))
            End If

            Return Me.m_InventoryTransferRequestStatuses
        End Get
        Set(value As IList(Of Lookup.InventoryTransferRequestStatus))
            Me.m_InventoryTransferRequestStatuses = value
        End Set
    End Property

    Private m_InventoryTransferRequestSubmitToTypes As IList(Of Lookup.InventoryTransferRequestSubmitToType)
    ''' <summary>
    ''' Untimed list of Lookup.InventoryTransferRequestSubmitToType.
    ''' </summary>
    <DataMember()> Public Property InventoryTransferRequestSubmitToTypes As IList(Of Lookup.InventoryTransferRequestSubmitToType)
        Get
            If Me.m_InventoryTransferRequestSubmitToTypes Is Nothing Then
                Me.m_InventoryTransferRequestSubmitToTypes = DeserializeLookup(Of List(Of Lookup.InventoryTransferRequestSubmitToType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryTransferRequestSubmitToTypes"))
            End If

            Return Me.m_InventoryTransferRequestSubmitToTypes
        End Get
        Set(value As IList(Of Lookup.InventoryTransferRequestSubmitToType))
            Me.m_InventoryTransferRequestSubmitToTypes = value
        End Set
    End Property

    Private m_ReportStatuses As IList(Of ReportStatus)
    ''' <summary>
    ''' Untimed "ReportStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ReportStatuses As IList(Of ReportStatus)
        Get
            If Me.m_ReportStatuses Is Nothing Then
                Me.m_ReportStatuses = DeserializeLookup(Of List(Of ReportStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ReportStatuses"))
            End If

            Return Me.m_ReportStatuses
        End Get
        Set(value As IList(Of ReportStatus))
            Me.m_ReportStatuses = value
        End Set
    End Property

    Private m_BatchProcesses As IList(Of BatchProcess)
    ''' <summary>
    ''' Untimed "BatchProcesses" lookup.
    ''' </summary>
    <DataMember()> Public Property BatchProcesses As IList(Of BatchProcess)
        Get
            If Me.m_BatchProcesses Is Nothing Then
                Me.m_BatchProcesses = DeserializeLookup(Of List(Of BatchProcess))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BatchProcesses"))
            End If
            Return Me.m_BatchProcesses
        End Get
        Set(value As IList(Of BatchProcess))
            Me.m_BatchProcesses = value
        End Set
    End Property


    Private m_BatchGroups As IList(Of BatchGroup)
    ''' <summary>
    ''' Untimed "BatchGroups" lookup.
    ''' </summary>
    <DataMember()> Public Property BatchGroups As IList(Of BatchGroup)
        Get
            If Me.m_BatchGroups Is Nothing Then
                Me.m_BatchGroups = DeserializeLookup(Of List(Of BatchGroup))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BatchGroups"))
            End If
            Return Me.m_BatchGroups
        End Get
        Set(value As IList(Of BatchGroup))
            Me.m_BatchGroups = value
        End Set
    End Property

    Private m_BatchProcessSteps As IList(Of BatchProcessStep)
    ''' <summary>
    ''' Untimed "BatchProcessSteps" lookup.
    ''' </summary>
    <DataMember()> Public Property BatchProcessSteps As IList(Of BatchProcessStep)
        Get
            If Me.m_BatchProcessSteps Is Nothing Then
                Me.m_BatchProcessSteps = DeserializeLookup(Of List(Of BatchProcessStep))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BatchProcessSteps"))
            End If

            Return Me.m_BatchProcessSteps
        End Get
        Set(value As IList(Of BatchProcessStep))
            Me.m_BatchProcessSteps = value
        End Set
    End Property

    Private m_SystemProcesses As IList(Of SystemProcess)
    ''' <summary>
    ''' Untimed "SystemProcesses" lookup.
    ''' </summary>
    <DataMember()> Public Property SystemProcesses As IList(Of SystemProcess)

        Get
            If Me.m_SystemProcesses Is Nothing Then
                Me.m_SystemProcesses = DeserializeLookup(Of List(Of SystemProcess))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SystemProcesses"))
            End If

            Return Me.m_SystemProcesses
        End Get
        Set(value As IList(Of SystemProcess))
            Me.m_SystemProcesses = value
        End Set
    End Property

    Private m_BatchProcessErrors As IList(Of BatchProcessError)
    ''' <summary>
    ''' Untimed "BatchProcessErrors" lookup.
    ''' </summary>
    <DataMember()> Public Property BatchProcessErrors As IList(Of BatchProcessError)

        Get
            If Me.m_BatchProcessErrors Is Nothing Then
                Me.m_BatchProcessErrors = DeserializeLookup(Of List(Of BatchProcessError))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("BatchProcessErrors"))
            End If

            Return Me.m_BatchProcessErrors
        End Get
        Set(value As IList(Of BatchProcessError))
            Me.m_BatchProcessErrors = value
        End Set
    End Property

    Private m_FIRejectedReasons As IList(Of FIRejectedReason)
    ''' <summary>
    ''' Timed "FIRejectedReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property FIRejectedReasons As IList(Of FIRejectedReason)
        Get
            If Me.m_FIRejectedReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFIRejectedReasons) > m_RefreshTimeLimit Then
                Me.m_FIRejectedReasons = DeserializeLookup(Of List(Of FIRejectedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FIRejectedReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctFIRejectedReasons) = TormevoDateTime.Now
            End If

            Return Me.m_FIRejectedReasons
        End Get
        Set(value As IList(Of FIRejectedReason))
            Me.m_FIRejectedReasons = value
        End Set
    End Property

    Private m_FMRejectedReasons As IList(Of FMRejectedReason)
    ''' <summary>
    ''' Timed "FMRejectedReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property FMRejectedReasons As IList(Of FMRejectedReason)
        Get
            If Me.m_FMRejectedReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFMRejectedReasons) > m_RefreshTimeLimit Then
                Me.m_FMRejectedReasons = DeserializeLookup(Of List(Of FMRejectedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FMRejectedReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctFMRejectedReasons) = TormevoDateTime.Now
            End If
            Return Me.m_FMRejectedReasons
        End Get
        Set(value As IList(Of FMRejectedReason))
            Me.m_FMRejectedReasons = value
        End Set
    End Property


    Private m_HearAboutWICReferralSources As IList(Of HearAboutWICReferralSource)
    ''' <summary>
    ''' Timed "HearAboutWICReferralSources" lookup whose clock entry is spelled
    ''' cthearAboutWICReferralSources with a lowercase h.
    ''' </summary>
    <DataMember()> Public Property HearAboutWICReferralSources As IList(Of HearAboutWICReferralSource)
        Get
            If Me.m_HearAboutWICReferralSources Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.cthearAboutWICReferralSources) > m_RefreshTimeLimit Then
                Me.m_HearAboutWICReferralSources = DeserializeLookup(Of List(Of HearAboutWICReferralSource))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HearAboutWICReferralSources"))
                m_ConfigurationTablesList(ConfigurationEntities.cthearAboutWICReferralSources) = TormevoDateTime.Now
            End If

            Return Me.m_HearAboutWICReferralSources
        End Get
        Set(value As IList(Of HearAboutWICReferralSource))
            Me.m_HearAboutWICReferralSources = value
        End Set
    End Property

    Private m_VoidReasons As IList(Of FIVoidReason)
    ''' <summary>
    ''' Untimed list of FIVoidReason items under the key "VoidReasons".
    ''' </summary>
    <DataMember()> Public Property VoidReasons As IList(Of FIVoidReason)

        Get
            If Me.m_VoidReasons Is Nothing Then
                Me.m_VoidReasons = DeserializeLookup(Of List(Of FIVoidReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VoidReasons"))
            End If

            Return Me.m_VoidReasons
        End Get
        Set(value As IList(Of FIVoidReason))
            Me.m_VoidReasons = value
        End Set
    End Property

    Private m_FarmersMarketAgeCategories As IList(Of FarmersMarketAgeCategory)
    ''' <summary>
    ''' Untimed "FarmersMarketAgeCategories" lookup; the test omits Me but reads the same field.
    ''' </summary>
    <DataMember()> Public Property FarmersMarketAgeCategories As IList(Of FarmersMarketAgeCategory)

        Get
            If m_FarmersMarketAgeCategories Is Nothing Then
                Me.m_FarmersMarketAgeCategories = DeserializeLookup(Of List(Of FarmersMarketAgeCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FarmersMarketAgeCategories"))
            End If

            Return Me.m_FarmersMarketAgeCategories
        End Get
        Set(value As IList(Of FarmersMarketAgeCategory))
            Me.m_FarmersMarketAgeCategories = value
        End Set
    End Property

    Private m_WICTaskStatuses As IList(Of WICTaskStatus)
    ''' <summary>
    ''' Timed "WICTaskStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property WICTaskStatuses As IList(Of WICTaskStatus)

        Get
            If Me.m_WICTaskStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctWICTaskStatuses) > m_RefreshTimeLimit Then
                Me.m_WICTaskStatuses = DeserializeLookup(Of List(Of WICTaskStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("WICTaskStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctWICTaskStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_WICTaskStatuses
        End Get
        Set(value As IList(Of WICTaskStatus))
            Me.m_WICTaskStatuses = value

        End Set
    End Property

    Private m_WICTaskPriorityLevels As IList(Of WICTaskPriorityLevel)
    ''' <summary>
    ''' Untimed "WICTaskPriorityLevels" lookup.
    ''' </summary>
    <DataMember()> Public Property WICTaskPriorityLevels As IList(Of WICTaskPriorityLevel)
        Get
            If Me.m_WICTaskPriorityLevels Is Nothing Then
                Me.m_WICTaskPriorityLevels = DeserializeLookup(Of List(Of WICTaskPriorityLevel))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("WICTaskPriorityLevels"))
            End If

            Return Me.m_WICTaskPriorityLevels
        End Get
        Set(value As IList(Of WICTaskPriorityLevel))
            Me.m_WICTaskPriorityLevels = value
        End Set
    End Property

    Private m_PeerGroupOverrideReasons As IList(Of PeerGroupAssignmentManualOverrideReason)
    ''' <summary>
    ''' Timed list of PeerGroupAssignmentManualOverrideReason items under the key
    ''' "PeerGroupOverrideReasons".
    ''' </summary>
    <DataMember()> Public Property PeerGroupOverrideReasons As IList(Of PeerGroupAssignmentManualOverrideReason)
        Get
            If Me.m_PeerGroupOverrideReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPeerGroupOverrideReasons) > m_RefreshTimeLimit Then
                Me.m_PeerGroupOverrideReasons = DeserializeLookup(Of List(Of PeerGroupAssignmentManualOverrideReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PeerGroupOverrideReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPeerGroupOverrideReasons) = TormevoDateTime.Now
            End If
            Return Me.m_PeerGroupOverrideReasons
        End Get
        Set(value As IList(Of PeerGroupAssignmentManualOverrideReason))
            Me.m_PeerGroupOverrideReasons = value
        End Set
    End Property

    Private m_MonitoringVisitAssessments As IList(Of MonitoringVisitAssessment)
    ''' <summary>
    ''' Untimed "MonitoringVisitAssessments" lookup.
    ''' </summary>
    <DataMember()> Public Property MonitoringVisitAssessments As IList(Of MonitoringVisitAssessment)
        Get
            If Me.m_MonitoringVisitAssessments Is Nothing Then
                Me.m_MonitoringVisitAssessments = DeserializeLookup(Of List(Of MonitoringVisitAssessment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MonitoringVisitAssessments"))
            End If

            Return Me.m_MonitoringVisitAssessments
        End Get
        Set(value As IList(Of MonitoringVisitAssessment))
            Me.m_MonitoringVisitAssessments = value
        End Set
    End Property

    Private m_MonitoringVisitStatuses As IList(Of MonitoringVisitStatus)
    ''' <summary>
    ''' Timed "MonitoringVisitStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property MonitoringVisitStatuses As IList(Of MonitoringVisitStatus)

        Get
            If Me.m_MonitoringVisitStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMonitoringVisitStatuses) > m_RefreshTimeLimit Then
                Me.m_MonitoringVisitStatuses = DeserializeLookup(Of List(Of MonitoringVisitStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MonitoringVisitStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMonitoringVisitStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_MonitoringVisitStatuses
        End Get
        Set(value As IList(Of MonitoringVisitStatus))
            Me.m_MonitoringVisitStatuses = value
        End Set
    End Property

    Private m_MonitoringVisitTypes As IList(Of MonitoringVisitType)
    ''' <summary>
    ''' Timed "MonitoringVisitTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property MonitoringVisitTypes As IList(Of MonitoringVisitType)

        Get
            If Me.m_MonitoringVisitTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMonitoringVisitTypes) > m_RefreshTimeLimit Then
                Me.m_MonitoringVisitTypes = DeserializeLookup(Of List(Of MonitoringVisitType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MonitoringVisitTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMonitoringVisitTypes) = TormevoDateTime.Now
            End If

            Return Me.m_MonitoringVisitTypes
        End Get
        Set(value As IList(Of MonitoringVisitType))
            Me.m_MonitoringVisitTypes = value
        End Set
    End Property

    Private m_MonitoringVisitObservations As IList(Of Lookup.MonitoringVisitObservation)
    ''' <summary>
    ''' Timed list of Lookup.MonitoringVisitObservation.
    ''' </summary>
    <DataMember()> Public Property MonitoringVisitObservations As IList(Of Lookup.MonitoringVisitObservation)

        Get
            If Me.m_MonitoringVisitObservations Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMonitoringVisitObservations) > m_RefreshTimeLimit Then
                Me.m_MonitoringVisitObservations = DeserializeLookup(Of List(Of Lookup.MonitoringVisitObservation))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MonitoringVisitObservations"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMonitoringVisitObservations) = TormevoDateTime.Now
            End If
            Return Me.m_MonitoringVisitObservations
        End Get
        Set(value As IList(Of Lookup.MonitoringVisitObservation))
            Me.m_MonitoringVisitObservations = value
        End Set
    End Property

    Private m_SourcesOfDrinkingWater As IList(Of SourceOfDrinkingWater)
    ''' <summary>
    ''' Timed "SourcesOfDrinkingWater" lookup.
    ''' </summary>
    <DataMember()> Public Property SourcesOfDrinkingWater As IList(Of SourceOfDrinkingWater)

        Get
            If Me.m_SourcesOfDrinkingWater Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctSourcesOfDrinkingWater) > m_RefreshTimeLimit Then
                Me.m_SourcesOfDrinkingWater = DeserializeLookup(Of List(Of SourceOfDrinkingWater))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SourcesOfDrinkingWater"))
                m_ConfigurationTablesList(ConfigurationEntities.ctSourcesOfDrinkingWater) = TormevoDateTime.Now
            End If
            Return Me.m_SourcesOfDrinkingWater
        End Get
        Set(value As IList(Of SourceOfDrinkingWater))
            Me.m_SourcesOfDrinkingWater = value
        End Set
    End Property

    Private m_AppUserTypes As IList(Of AppUserType)
    ''' <summary>
    ''' Untimed "AppUserTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property AppUserTypes As IList(Of AppUserType)

        Get
            If Me.m_AppUserTypes Is Nothing Then
                Me.m_AppUserTypes = DeserializeLookup(Of List(Of AppUserType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppUserTypes"))
            End If

            Return Me.m_AppUserTypes
        End Get
        Set(value As IList(Of AppUserType))
            Me.m_AppUserTypes = value
        End Set
    End Property

    Private m_AutoBenefitsSearchFilters As IList(Of AutoBenefitsSearchFilter)
    ''' <summary>
    ''' Untimed "AutoBenefitsSearchFilters" lookup.
    ''' </summary>
    <DataMember()> Public Property AutoBenefitsSearchFilters As IList(Of AutoBenefitsSearchFilter)

        Get
            If Me.m_AutoBenefitsSearchFilters Is Nothing Then
                Me.m_AutoBenefitsSearchFilters = DeserializeLookup(Of List(Of AutoBenefitsSearchFilter))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AutoBenefitsSearchFilters"))
            End If

            Return Me.m_AutoBenefitsSearchFilters
        End Get
        Set(value As IList(Of AutoBenefitsSearchFilter))
            Me.m_AutoBenefitsSearchFilters = value

        End Set
    End Property

    Private m_InvestigationStatuses As IList(Of InvestigationStatus)
    ''' <summary>
    ''' Timed "InvestigationStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property InvestigationStatuses As IList(Of InvestigationStatus)
        Get
            If Me.m_InvestigationStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInvestigationStatuses) > m_RefreshTimeLimit Then
                Me.m_InvestigationStatuses = DeserializeLookup(Of List(Of InvestigationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InvestigationStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInvestigationStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_InvestigationStatuses
        End Get
        Set(value As IList(Of InvestigationStatus))
            Me.m_InvestigationStatuses = value
        End Set
    End Property

    Private m_FoodBasketAnalysisOutcomes As IList(Of FoodBasketAnalysisOutcome)
    ''' <summary>
    ''' Untimed "FoodBasketAnalysisOutcomes" lookup.
    ''' </summary>
    <DataMember()> Public Property FoodBasketAnalysisOutcomes As IList(Of FoodBasketAnalysisOutcome)

        Get
            If Me.m_FoodBasketAnalysisOutcomes Is Nothing Then
                Me.m_FoodBasketAnalysisOutcomes = DeserializeLookup(Of List(Of FoodBasketAnalysisOutcome))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FoodBasketAnalysisOutcomes"))
            End If

            Return Me.m_FoodBasketAnalysisOutcomes
        End Get
        Set(value As IList(Of FoodBasketAnalysisOutcome))
            Me.m_FoodBasketAnalysisOutcomes = value
        End Set
    End Property

    Private m_PriceAnalysisExceptions As IList(Of PriceAnalysisException)
    ''' <summary>
    ''' Timed "PriceAnalysisExceptions" lookup.
    ''' </summary>
    <DataMember()> Public Property PriceAnalysisExceptions As IList(Of PriceAnalysisException)
        Get
            If Me.m_PriceAnalysisExceptions Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPriceAnalysisExceptions) > m_RefreshTimeLimit Then
                Me.m_PriceAnalysisExceptions = DeserializeLookup(Of List(Of PriceAnalysisException))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PriceAnalysisExceptions"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPriceAnalysisExceptions) = TormevoDateTime.Now
            End If
            Return Me.m_PriceAnalysisExceptions
        End Get
        Set(value As IList(Of PriceAnalysisException))
            Me.m_PriceAnalysisExceptions = value
        End Set
    End Property

    Private m_InvestigationAssessments As IList(Of InvestigationAssessment)
    ''' <summary>
    ''' Untimed "InvestigationAssessments" lookup.
    ''' </summary>
    <DataMember()> Public Property InvestigationAssessments As IList(Of InvestigationAssessment)
        Get
            If Me.m_InvestigationAssessments Is Nothing Then
                Me.m_InvestigationAssessments = DeserializeLookup(Of List(Of InvestigationAssessment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InvestigationAssessments"))
            End If

            Return Me.m_InvestigationAssessments
        End Get
        Set(value As IList(Of InvestigationAssessment))
            Me.m_InvestigationAssessments = value

        End Set
    End Property


    Private m_CustomerServiceIssueTypes As IList(Of CustomerServiceIssueType)
    ''' <summary>
    ''' Timed "CustomerServiceIssueTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property CustomerServiceIssueTypes As IList(Of CustomerServiceIssueType)

        Get
            If Me.m_CustomerServiceIssueTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCustomerServiceIssueTypes) > m_RefreshTimeLimit Then
                Me.m_CustomerServiceIssueTypes = DeserializeLookup(Of List(Of CustomerServiceIssueType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CustomerServiceIssueTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCustomerServiceIssueTypes) = TormevoDateTime.Now
            End If
            Return Me.m_CustomerServiceIssueTypes
        End Get
        Set(value As IList(Of CustomerServiceIssueType))
            Me.m_CustomerServiceIssueTypes = value
        End Set
    End Property

    Private m_CustomerServiceIssueResolutionTypes As IList(Of CustomerServiceIssueResolutionType)
    ''' <summary>
    ''' Timed "CustomerServiceIssueResolutionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property CustomerServiceIssueResolutionTypes As IList(Of CustomerServiceIssueResolutionType)
        Get
            If Me.m_CustomerServiceIssueResolutionTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCustomerServiceIssueResolutionTypes) > m_RefreshTimeLimit Then
                Me.m_CustomerServiceIssueResolutionTypes = DeserializeLookup(Of List(Of CustomerServiceIssueResolutionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CustomerServiceIssueResolutionTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCustomerServiceIssueResolutionTypes) = TormevoDateTime.Now
            End If
            Return Me.m_CustomerServiceIssueResolutionTypes
        End Get
        Set(value As IList(Of CustomerServiceIssueResolutionType))
            Me.m_CustomerServiceIssueResolutionTypes = value
        End Set
    End Property

    Private m_CustomerServiceIssueStatuses As IList(Of CustomerServiceIssueStatus)
    ''' <summary>
    ''' Untimed "CustomerServiceIssueStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property CustomerServiceIssueStatuses As IList(Of CustomerServiceIssueStatus)

        Get
            If Me.m_CustomerServiceIssueStatuses Is Nothing Then
                Me.m_CustomerServiceIssueStatuses = DeserializeLookup(Of List(Of CustomerServiceIssueStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CustomerServiceIssueStatuses"))
            End If

            Return Me.m_CustomerServiceIssueStatuses
        End Get
        Set(value As IList(Of CustomerServiceIssueStatus))
            Me.m_CustomerServiceIssueStatuses = value
        End Set
    End Property

    Private m_ViolationTypes As IList(Of ViolationType)
    ''' <summary>
    ''' Untimed "ViolationTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property ViolationTypes As IList(Of ViolationType)
        Get
            If Me.m_ViolationTypes Is Nothing Then
                Me.m_ViolationTypes = DeserializeLookup(Of List(Of ViolationType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ViolationTypes"))
            End If

            Return Me.m_ViolationTypes
        End Get
        Set(value As IList(Of ViolationType))
            Me.m_ViolationTypes = value
        End Set
    End Property

    Private m_NTEAlgorithms As IList(Of NTEAlgorithm)
    ''' <summary>
    ''' Untimed "NTEAlgorithms" lookup.
    ''' </summary>
    <DataMember()> Public Property NTEAlgorithms As IList(Of NTEAlgorithm)
        Get
            If Me.m_NTEAlgorithms Is Nothing Then
                Me.m_NTEAlgorithms = DeserializeLookup(Of List(Of NTEAlgorithm))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NTEAlgorithms"))
            End If

            Return Me.m_NTEAlgorithms
        End Get
        Set(value As IList(Of NTEAlgorithm))
            Me.m_NTEAlgorithms = value
        End Set
    End Property

    Private m_NTEDataInputs As IList(Of NTEDataInput)
    ''' <summary>
    ''' Untimed "NTEDataInputs" lookup.
    ''' </summary>
    <DataMember()> Public Property NTEDataInputs As IList(Of NTEDataInput)
        Get
            If Me.m_NTEDataInputs Is Nothing Then
                Me.m_NTEDataInputs = DeserializeLookup(Of List(Of NTEDataInput))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NTEDataInputs"))
            End If

            Return Me.m_NTEDataInputs
        End Get
        Set(value As IList(Of NTEDataInput))
            Me.m_NTEDataInputs = value
        End Set
    End Property


    Private m_InventorySurveyAssessments As IList(Of InventorySurveyAssessment)
    ''' <summary>
    ''' Timed "InventorySurveyAssessments" lookup.
    ''' </summary>
    <DataMember()> Public Property InventorySurveyAssessments As IList(Of InventorySurveyAssessment)
        Get
            If Me.m_InventorySurveyAssessments Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInventorySurveyAssessments) > m_RefreshTimeLimit Then
                Me.m_InventorySurveyAssessments = DeserializeLookup(Of List(Of InventorySurveyAssessment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventorySurveyAssessments"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInventorySurveyAssessments) = TormevoDateTime.Now
            End If
            Return Me.m_InventorySurveyAssessments
        End Get
        Set(value As IList(Of InventorySurveyAssessment))
            Me.m_InventorySurveyAssessments = value
        End Set
    End Property

    Private m_InventorySurveyStatuses As IList(Of InventorySurveyStatus)
    ''' <summary>
    ''' Timed "InventorySurveyStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property InventorySurveyStatuses As IList(Of InventorySurveyStatus)
        Get
            If Me.m_InventorySurveyStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInventorySurveyStatuses) > m_RefreshTimeLimit Then
                Me.m_InventorySurveyStatuses = DeserializeLookup(Of List(Of InventorySurveyStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventorySurveyStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInventorySurveyStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_InventorySurveyStatuses
        End Get
        Set(value As IList(Of InventorySurveyStatus))
            Me.m_InventorySurveyStatuses = value
        End Set
    End Property


    Private m_NewApplicantPriceAcceptanceMethods As IList(Of NewApplicantPriceAcceptanceMethod)
    ''' <summary>
    ''' Untimed "NewApplicantPriceAcceptanceMethods" lookup.
    ''' </summary>
    <DataMember()> Public Property NewApplicantPriceAcceptanceMethods As IList(Of NewApplicantPriceAcceptanceMethod)
        Get
            If Me.m_NewApplicantPriceAcceptanceMethods Is Nothing Then
                Me.m_NewApplicantPriceAcceptanceMethods = DeserializeLookup(Of List(Of NewApplicantPriceAcceptanceMethod))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NewApplicantPriceAcceptanceMethods"))
            End If

            Return Me.m_NewApplicantPriceAcceptanceMethods
        End Get
        Set(value As IList(Of NewApplicantPriceAcceptanceMethod))
            Me.m_NewApplicantPriceAcceptanceMethods = value
        End Set
    End Property

    Private m_ViolationReviewPeriodDefinitions As IList(Of ViolationReviewPeriodDefinition)
    ''' <summary>
    ''' Untimed "ViolationReviewPeriodDefinitions" lookup.
    ''' </summary>
    <DataMember()> Public Property ViolationReviewPeriodDefinitions As IList(Of ViolationReviewPeriodDefinition)

        Get
            If Me.m_ViolationReviewPeriodDefinitions Is Nothing Then
                Me.m_ViolationReviewPeriodDefinitions = DeserializeLookup(Of List(Of ViolationReviewPeriodDefinition))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ViolationReviewPeriodDefinitions"))
            End If

            Return Me.m_ViolationReviewPeriodDefinitions
        End Get
        Set(value As IList(Of ViolationReviewPeriodDefinition))
            Me.m_ViolationReviewPeriodDefinitions = value
        End Set
    End Property

    Private m_MultipleDisqualificationsImplementations As IList(Of MultipleDisqualificationsImplementation)
    ''' <summary>
    ''' Untimed "MultipleDisqualificationsImplementations" lookup.
    ''' </summary>
    <DataMember()> Public Property MultipleDisqualificationsImplementations As IList(Of MultipleDisqualificationsImplementation)
        Get
            If Me.m_MultipleDisqualificationsImplementations Is Nothing Then
                Me.m_MultipleDisqualificationsImplementations = DeserializeLookup(Of List(Of MultipleDisqualificationsImplementation))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MultipleDisqualificationsImplementations"))
            End If

            Return Me.m_MultipleDisqualificationsImplementations
        End Get
        Set(value As IList(Of MultipleDisqualificationsImplementation))
            Me.m_MultipleDisqualificationsImplementations = value

        End Set
    End Property

    Private m_ExpenseRevenueCategories As IList(Of ExpenseRevenueCategory)
    ''' <summary>
    ''' Untimed "ExpenseRevenueCategories" lookup.
    ''' </summary>
    <DataMember()> Public Property ExpenseRevenueCategories As IList(Of ExpenseRevenueCategory)
        Get
            If Me.m_ExpenseRevenueCategories Is Nothing Then
                Me.m_ExpenseRevenueCategories = DeserializeLookup(Of List(Of ExpenseRevenueCategory))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ExpenseRevenueCategories"))
            End If

            Return Me.m_ExpenseRevenueCategories
        End Get
        Set(value As IList(Of ExpenseRevenueCategory))
            Me.m_ExpenseRevenueCategories = value

        End Set
    End Property

    Private m_GrantTypes As IList(Of GrantType)
    ''' <summary>
    ''' Untimed "GrantTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property GrantTypes As IList(Of GrantType)
        Get
            If Me.m_GrantTypes Is Nothing Then
                Me.m_GrantTypes = DeserializeLookup(Of List(Of GrantType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("GrantTypes"))
            End If

            Return Me.m_GrantTypes
        End Get
        Set(value As IList(Of GrantType))
            Me.m_GrantTypes = value

        End Set
    End Property

    Private m_EncumbranceMethod As IList(Of EncumbranceMethod)
    ''' <summary>
    ''' Timed lookup fetched under the key "EncumbranceMethod" but aged by ctencumbranceMethods,
    ''' whose name is plural and starts with a lowercase e.
    ''' </summary>
    <DataMember()> Public Property EncumbranceMethod As IList(Of EncumbranceMethod)
        Get
            If Me.m_EncumbranceMethod Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctencumbranceMethods) > m_RefreshTimeLimit Then
                Me.m_EncumbranceMethod = DeserializeLookup(Of List(Of EncumbranceMethod))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EncumbranceMethod"))
                m_ConfigurationTablesList(ConfigurationEntities.ctencumbranceMethods) = TormevoDateTime.Now
            End If
            Return Me.m_EncumbranceMethod
        End Get
        Set(value As IList(Of EncumbranceMethod))
            Me.m_EncumbranceMethod = value
        End Set
    End Property

    Private m_ComplianceBuyAssessments As IList(Of ComplianceBuyAssessment)
    ''' <summary>
    ''' Timed "ComplianceBuyAssessments" lookup.
    ''' </summary>
    <DataMember()> Public Property ComplianceBuyAssessments As IList(Of ComplianceBuyAssessment)
        Get
            If Me.m_ComplianceBuyAssessments Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctComplianceBuyAssessments) > m_RefreshTimeLimit Then
                Me.m_ComplianceBuyAssessments = DeserializeLookup(Of List(Of ComplianceBuyAssessment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ComplianceBuyAssessments"))
                m_ConfigurationTablesList(ConfigurationEntities.ctComplianceBuyAssessments) = TormevoDateTime.Now
            End If
            Return Me.m_ComplianceBuyAssessments
        End Get
        Set(value As IList(Of ComplianceBuyAssessment))
            Me.m_ComplianceBuyAssessments = value
        End Set
    End Property

    Private m_AssessmentType As IList(Of AssessmentType)
    ''' <summary>
    ''' Untimed "AssessmentType" lookup.
    ''' </summary>
    <DataMember()> Public Property AssessmentType As IList(Of AssessmentType)
        Get
            If Me.m_AssessmentType Is Nothing Then
                Me.m_AssessmentType = DeserializeLookup(Of List(Of AssessmentType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AssessmentType"))
            End If

            Return Me.m_AssessmentType
        End Get
        Set(value As IList(Of AssessmentType))
            Me.m_AssessmentType = value
        End Set
    End Property

    Private m_ComplianceBuyStatuses As IList(Of ComplianceBuyStatus)
    ''' <summary>
    ''' Timed "ComplianceBuyStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ComplianceBuyStatuses As IList(Of ComplianceBuyStatus)
        Get
            If Me.m_ComplianceBuyStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctComplianceBuyStatuses) > m_RefreshTimeLimit Then
                Me.m_ComplianceBuyStatuses = DeserializeLookup(Of List(Of ComplianceBuyStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ComplianceBuyStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctComplianceBuyStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_ComplianceBuyStatuses
        End Get
        Set(value As IList(Of ComplianceBuyStatus))
            Me.m_ComplianceBuyStatuses = value
        End Set
    End Property

    Private m_InventoryAuditAssessments As IList(Of InventoryAuditAssessment)
    ''' <summary>
    ''' Timed "InventoryAuditAssessments" lookup.
    ''' </summary>
    <DataMember()> Public Property InventoryAuditAssessments As IList(Of InventoryAuditAssessment)
        Get
            If Me.m_InventoryAuditAssessments Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInventoryAuditAssessments) > m_RefreshTimeLimit Then
                Me.m_InventoryAuditAssessments = DeserializeLookup(Of List(Of InventoryAuditAssessment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryAuditAssessments"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInventoryAuditAssessments) = TormevoDateTime.Now
            End If
            Return Me.m_InventoryAuditAssessments
        End Get
        Set(value As IList(Of InventoryAuditAssessment))
            Me.m_InventoryAuditAssessments = value
        End Set
    End Property

    Private m_InventoryAuditStatuses As IList(Of InventoryAuditStatus)
    ''' <summary>
    ''' Timed "InventoryAuditStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property InventoryAuditStatuses As IList(Of InventoryAuditStatus)
        Get
            If Me.m_InventoryAuditStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctInventoryAuditStatuses) > m_RefreshTimeLimit Then
                Me.m_InventoryAuditStatuses = DeserializeLookup(Of List(Of InventoryAuditStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryAuditStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctInventoryAuditStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_InventoryAuditStatuses
        End Get
        Set(value As IList(Of InventoryAuditStatus))
            Me.m_InventoryAuditStatuses = value
        End Set
    End Property

    Private m_VendorHighRiskReasons As IList(Of VendorHighRiskReason)
    ''' <summary>
    ''' Timed "VendorHighRiskReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorHighRiskReasons As IList(Of VendorHighRiskReason)
        Get
            If Me.m_VendorHighRiskReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVendorHighRiskReasons) > m_RefreshTimeLimit Then
                Me.m_VendorHighRiskReasons = DeserializeLookup(Of List(Of VendorHighRiskReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorHighRiskReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVendorHighRiskReasons) = TormevoDateTime.Now
            End If
            Return Me.m_VendorHighRiskReasons
        End Get
        Set(value As IList(Of VendorHighRiskReason))
            Me.m_VendorHighRiskReasons = value
        End Set
    End Property

    Private m_CommunicationTemplateTypes As IList(Of VendorCommunicationTemplateType)
    ''' <summary>
    ''' Untimed list of VendorCommunicationTemplateType items under the key
    ''' "CommunicationTemplateTypes".
    ''' </summary>
    <DataMember()> Public Property CommunicationTemplateTypes As IList(Of VendorCommunicationTemplateType)
        Get
            If Me.m_CommunicationTemplateTypes Is Nothing Then
                Me.m_CommunicationTemplateTypes = DeserializeLookup(Of List(Of VendorCommunicationTemplateType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CommunicationTemplateTypes"))
            End If

            Return Me.m_CommunicationTemplateTypes
        End Get
        Set(value As IList(Of VendorCommunicationTemplateType))
            Me.m_CommunicationTemplateTypes = value
        End Set
    End Property

    Private m_AlgorithmDomains As IList(Of AlgorithmDomain)
    ''' <summary>
    ''' Untimed "AlgorithmDomains" lookup.
    ''' </summary>
    <DataMember()> Public Property AlgorithmDomains As IList(Of AlgorithmDomain)
        Get
            If Me.m_AlgorithmDomains Is Nothing Then
                Me.m_AlgorithmDomains = DeserializeLookup(Of List(Of AlgorithmDomain))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AlgorithmDomains"))
            End If

            Return Me.m_AlgorithmDomains
        End Get
        Set(value As IList(Of AlgorithmDomain))
            Me.m_AlgorithmDomains = value
        End Set
    End Property

    Private m_AlgorithmFunctions As IList(Of AlgorithmFunction)
    ''' <summary>
    ''' Untimed "AlgorithmFunctions" lookup.
    ''' </summary>
    <DataMember()> Public Property AlgorithmFunctions As IList(Of AlgorithmFunction)
        Get
            If Me.m_AlgorithmFunctions Is Nothing Then
                Me.m_AlgorithmFunctions = DeserializeLookup(Of List(Of AlgorithmFunction))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AlgorithmFunctions"))
            End If

            Return Me.m_AlgorithmFunctions
        End Get
        Set(value As IList(Of AlgorithmFunction))
            Me.m_AlgorithmFunctions = value
        End Set
    End Property

    Private m_AlgorithmOperators As IList(Of AlgorithmOperator)
    ''' <summary>
    ''' Untimed "AlgorithmOperators" lookup.
    ''' </summary>
    <DataMember()> Public Property AlgorithmOperators As IList(Of AlgorithmOperator)
        Get
            If Me.m_AlgorithmOperators Is Nothing Then
                Me.m_AlgorithmOperators = DeserializeLookup(Of List(Of AlgorithmOperator))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AlgorithmOperators"))
            End If

            Return Me.m_AlgorithmOperators
        End Get
        Set(value As IList(Of AlgorithmOperator))
            Me.m_AlgorithmOperators = value
        End Set
    End Property

    Private m_AlgorithmPlaceholders As IList(Of AlgorithmPlaceholder)
    ''' <summary>
    ''' Untimed "AlgorithmPlaceholders" lookup.
    ''' </summary>
    <DataMember()> Public Property AlgorithmPlaceholders As IList(Of AlgorithmPlaceholder)
        Get
            If Me.m_AlgorithmPlaceholders Is Nothing Then
                Me.m_AlgorithmPlaceholders = DeserializeLookup(Of List(Of AlgorithmPlaceholder))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AlgorithmPlaceholders"))
            End If

            Return Me.m_AlgorithmPlaceholders
        End Get
        Set(value As IList(Of AlgorithmPlaceholder))
            Me.m_AlgorithmPlaceholders = value
        End Set
    End Property

    Private m_PreferredMethodsOfContact As IList(Of Lookup.PreferredMethodOfContact)
    ''' <summary>
    ''' Untimed list of Lookup.PreferredMethodOfContact under "PreferredMethodsOfContact".
    ''' </summary>
    <DataMember()> Public Property PreferredMethodsOfContact As IList(Of Lookup.PreferredMethodOfContact)

        Get
            If Me.m_PreferredMethodsOfContact Is Nothing Then
                Me.m_PreferredMethodsOfContact = DeserializeLookup(Of List(Of Lookup.PreferredMethodOfContact))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PreferredMethodsOfContact"))
            End If

            Return Me.m_PreferredMethodsOfContact
        End Get
        Set(value As IList(Of Lookup.PreferredMethodOfContact))
            Me.m_PreferredMethodsOfContact = value
        End Set
    End Property

    Private m_ForecastComponentTypes As IList(Of ForecastComponentType)
    ''' <summary>
    ''' Untimed "ForecastComponentTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property ForecastComponentTypes As IList(Of ForecastComponentType)

        Get
            If Me.m_ForecastComponentTypes Is Nothing Then
                Me.m_ForecastComponentTypes = DeserializeLookup(Of List(Of ForecastComponentType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ForecastComponentTypes"))
            End If

            Return Me.m_ForecastComponentTypes
        End Get
        Set(value As IList(Of ForecastComponentType))
            Me.m_ForecastComponentTypes = value
        End Set
    End Property

    Private m_ExternalFactorComparisonMetrics As IList(Of ExternalFactorComparisonMetric)
    ''' <summary>
    ''' Untimed "ExternalFactorComparisonMetrics" lookup.
    ''' </summary>
    <DataMember()> Public Property ExternalFactorComparisonMetrics As IList(Of ExternalFactorComparisonMetric)
        Get
            If Me.m_ExternalFactorComparisonMetrics Is Nothing Then
                Me.m_ExternalFactorComparisonMetrics = DeserializeLookup(Of List(Of ExternalFactorComparisonMetric))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ExternalFactorComparisonMetrics"))
            End If

            Return Me.m_ExternalFactorComparisonMetrics
        End Get
        Set(value As IList(Of ExternalFactorComparisonMetric))
            Me.m_ExternalFactorComparisonMetrics = value
        End Set
    End Property

    Private m_VendorAppealOutcomes As IList(Of VendorAppealOutcome)
    ''' <summary>
    ''' Timed "VendorAppealOutcomes" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorAppealOutcomes As IList(Of VendorAppealOutcome)
        Get
            If Me.m_VendorAppealOutcomes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVendorAppealOutcomes) > m_RefreshTimeLimit Then
                Me.m_VendorAppealOutcomes = DeserializeLookup(Of List(Of VendorAppealOutcome))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorAppealOutcomes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVendorAppealOutcomes) = TormevoDateTime.Now
            End If
            Return Me.m_VendorAppealOutcomes
        End Get
        Set(value As IList(Of VendorAppealOutcome))
            Me.m_VendorAppealOutcomes = value
        End Set
    End Property

    Private m_VendorAppealStatuses As IList(Of VendorAppealStatus)
    ''' <summary>
    ''' Timed "VendorAppealStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorAppealStatuses As IList(Of VendorAppealStatus)
        Get
            If Me.m_VendorAppealStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVendorAppealStatuses) > m_RefreshTimeLimit Then
                Me.m_VendorAppealStatuses = DeserializeLookup(Of List(Of VendorAppealStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorAppealStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVendorAppealStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_VendorAppealStatuses
        End Get
        Set(value As IList(Of VendorAppealStatus))
            Me.m_VendorAppealStatuses = value
        End Set
    End Property

    Private m_HearingReasons As IList(Of HearingReason)
    ''' <summary>
    ''' Timed "HearingReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property HearingReasons As IList(Of HearingReason)
        Get
            If Me.m_HearingReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctHearingReasons) > m_RefreshTimeLimit Then
                Me.m_HearingReasons = DeserializeLookup(Of List(Of HearingReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HearingReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctHearingReasons) = TormevoDateTime.Now
            End If
            Return Me.m_HearingReasons
        End Get
        Set(value As IList(Of HearingReason))
            Me.m_HearingReasons = value
        End Set
    End Property

    Private m_HearingOutcomes As IList(Of HearingOutcome)
    ''' <summary>
    ''' Timed "HearingOutcomes" lookup.
    ''' </summary>
    <DataMember()> Public Property HearingOutcomes As IList(Of HearingOutcome)
        Get
            If Me.m_HearingOutcomes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctHearingOutcomes) > m_RefreshTimeLimit Then
                Me.m_HearingOutcomes = DeserializeLookup(Of List(Of HearingOutcome))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HearingOutcomes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctHearingOutcomes) = TormevoDateTime.Now
            End If
            Return Me.m_HearingOutcomes
        End Get
        Set(value As IList(Of HearingOutcome))
            Me.m_HearingOutcomes = value
        End Set
    End Property

    Private m_HearingTypes As IList(Of HearingType)
    ''' <summary>
    ''' Timed "HearingTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property HearingTypes As IList(Of HearingType)
        Get
            If Me.m_HearingTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctHearingTypes) > m_RefreshTimeLimit Then
                Me.m_HearingTypes = DeserializeLookup(Of List(Of HearingType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("HearingTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctHearingTypes) = TormevoDateTime.Now
            End If
            Return Me.m_HearingTypes
        End Get
        Set(value As IList(Of HearingType))
            Me.m_HearingTypes = value
        End Set
    End Property

    Private m_NutritionEducationClassModes As IList(Of Lookup.NutritionEducationClassMode)
    ''' <summary>
    ''' Untimed list of Lookup.NutritionEducationClassMode.
    ''' </summary>
    <DataMember()> Public Property NutritionEducationClassModes As IList(Of Lookup.NutritionEducationClassMode)
        Get
            If Me.m_NutritionEducationClassModes Is Nothing Then
                Me.m_NutritionEducationClassModes = DeserializeLookup(Of List(Of Lookup.NutritionEducationClassMode))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NutritionEducationClassModes"))
            End If

            Return Me.m_NutritionEducationClassModes
        End Get
        Set(value As IList(Of Lookup.NutritionEducationClassMode))
            Me.m_NutritionEducationClassModes = value
        End Set
    End Property

    Private m_OnlineApplicantStatus As IList(Of Lookup.OnlineApplicantStatus)
    ''' <summary>
    ''' Untimed list of Lookup.OnlineApplicantStatus.
    ''' </summary>
    <DataMember()> Public Property OnlineApplicantStatus As IList(Of Lookup.OnlineApplicantStatus)
        Get
            If Me.m_OnlineApplicantStatus Is Nothing Then
                Me.m_OnlineApplicantStatus = DeserializeLookup(Of List(Of Lookup.OnlineApplicantStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("OnlineApplicantStatus"))
            End If

            Return Me.m_OnlineApplicantStatus
        End Get
        Set(value As IList(Of Lookup.OnlineApplicantStatus))
            Me.m_OnlineApplicantStatus = value
        End Set
    End Property

    Private m_AppointmentStatuses As IList(Of AppointmentStatus)
    ''' <summary>
    ''' Untimed "AppointmentStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property AppointmentStatuses As IList(Of AppointmentStatus)
        Get
            If Me.m_AppointmentStatuses Is Nothing Then
                Me.m_AppointmentStatuses = DeserializeLookup(Of List(Of AppointmentStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppointmentStatuses"))
            End If

            Return Me.m_AppointmentStatuses
        End Get
        Set(value As IList(Of AppointmentStatus))
            Me.m_AppointmentStatuses = value
        End Set
    End Property

    Private m_AppointmentMadeTypes As IList(Of AppointmentMadeType)
    ''' <summary>
    ''' Untimed "AppointmentMadeTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property AppointmentMadeTypes As IList(Of AppointmentMadeType)
        Get
            If Me.m_AppointmentMadeTypes Is Nothing Then
                Me.m_AppointmentMadeTypes = DeserializeLookup(Of List(Of AppointmentMadeType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppointmentMadeTypes"))
            End If

            Return Me.m_AppointmentMadeTypes
        End Get
        Set(value As IList(Of AppointmentMadeType))
            Me.m_AppointmentMadeTypes = value
        End Set
    End Property

    Private m_AlternateFundingSources As IList(Of AlternateFundingSource)
    ''' <summary>
    ''' Untimed "AlternateFundingSources" lookup.
    ''' </summary>
    <DataMember()> Public Property AlternateFundingSources As IList(Of AlternateFundingSource)

        Get
            If Me.m_AlternateFundingSources Is Nothing Then
                Me.m_AlternateFundingSources = DeserializeLookup(Of List(Of AlternateFundingSource))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AlternateFundingSources"))
            End If

            Return Me.m_AlternateFundingSources
        End Get
        Set(value As IList(Of AlternateFundingSource))
            Me.m_AlternateFundingSources = value
        End Set
    End Property

    Private m_PendingListOverrideReasons As IList(Of PendingListOverrideReason)
    ''' <summary>
    ''' Timed "PendingListOverrideReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property PendingListOverrideReasons As IList(Of PendingListOverrideReason)
        Get
            If Me.m_PendingListOverrideReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPendingListOverrideReasons) > m_RefreshTimeLimit Then
                Me.m_PendingListOverrideReasons = DeserializeLookup(Of List(Of PendingListOverrideReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PendingListOverrideReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPendingListOverrideReasons) = TormevoDateTime.Now
            End If
            Return Me.m_PendingListOverrideReasons
        End Get
        Set(value As IList(Of PendingListOverrideReason))
            Me.m_PendingListOverrideReasons = value
        End Set
    End Property

    Private m_PendingListAddedReasons As IList(Of PendingListAddedReason)
    ''' <summary>
    ''' Timed "PendingListAddedReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property PendingListAddedReasons As IList(Of PendingListAddedReason)
        Get
            If Me.m_PendingListAddedReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPendingListAddedReasons) > m_RefreshTimeLimit Then
                Me.m_PendingListAddedReasons = DeserializeLookup(Of List(Of PendingListAddedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PendingListAddedReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPendingListAddedReasons) = TormevoDateTime.Now
            End If
            Return Me.m_PendingListAddedReasons
        End Get
        Set(value As IList(Of PendingListAddedReason))
            Me.m_PendingListAddedReasons = value
        End Set
    End Property

    Private m_PendingListRemovedReasons As IList(Of PendingListRemovedReason)
    ''' <summary>
    ''' Timed "PendingListRemovedReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property PendingListRemovedReasons As IList(Of PendingListRemovedReason)
        Get
            If Me.m_PendingListRemovedReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPendingListRemovedReasons) > m_RefreshTimeLimit Then
                Me.m_PendingListRemovedReasons = DeserializeLookup(Of List(Of PendingListRemovedReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PendingListRemovedReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPendingListRemovedReasons) = TormevoDateTime.Now
            End If
            Return Me.m_PendingListRemovedReasons
        End Get
        Set(value As IList(Of PendingListRemovedReason))
            Me.m_PendingListRemovedReasons = value
        End Set
    End Property

    Private m_PendingListClearReasons As IList(Of PendingListClearReason)
    ''' <summary>
    ''' Timed "PendingListClearReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property PendingListClearReasons As IList(Of PendingListClearReason)
        Get
            If Me.m_PendingListClearReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPendingListClearReasons) > m_RefreshTimeLimit Then
                Me.m_PendingListClearReasons = DeserializeLookup(Of List(Of PendingListClearReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PendingListClearReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPendingListClearReasons) = TormevoDateTime.Now
            End If
            Return Me.m_PendingListClearReasons
        End Get
        Set(value As IList(Of PendingListClearReason))
            Me.m_PendingListClearReasons = value
        End Set
    End Property

    Private m_PendingListStatuses As IList(Of PendingListStatus)
    ''' <summary>
    ''' Untimed "PendingListStatuses" lookup, although the four reason lists above it are timed.
    ''' </summary>
    <DataMember()> Public Property PendingListStatuses As IList(Of PendingListStatus)
        Get
            If Me.m_PendingListStatuses Is Nothing Then
                Me.m_PendingListStatuses = DeserializeLookup(Of List(Of PendingListStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PendingListStatuses"))
            End If

            Return Me.m_PendingListStatuses
        End Get
        Set(value As IList(Of PendingListStatus))
            Me.m_PendingListStatuses = value
        End Set
    End Property

    Private m_AppointmentCancelReasons As IList(Of AppointmentCancelReason)
    ''' <summary>
    ''' Timed "AppointmentCancelReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property AppointmentCancelReasons As IList(Of AppointmentCancelReason)
        Get
            If Me.m_AppointmentCancelReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctAppointmentCancelReasons) > m_RefreshTimeLimit Then
                Me.m_AppointmentCancelReasons = DeserializeLookup(Of List(Of AppointmentCancelReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppointmentCancelReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctAppointmentCancelReasons) = TormevoDateTime.Now
            End If
            Return Me.m_AppointmentCancelReasons
        End Get
        Set(value As IList(Of AppointmentCancelReason))
            Me.m_AppointmentCancelReasons = value
        End Set
    End Property

    Private m_AppointmentRescheduleReasons As IList(Of AppointmentRescheduleReason)
    ''' <summary>
    ''' Timed "AppointmentRescheduleReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property AppointmentRescheduleReasons As IList(Of AppointmentRescheduleReason)
        Get
            If Me.m_AppointmentRescheduleReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctAppointmentRescheduleReasons) > m_RefreshTimeLimit Then
                Me.m_AppointmentRescheduleReasons = DeserializeLookup(Of List(Of AppointmentRescheduleReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AppointmentRescheduleReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctAppointmentRescheduleReasons) = TormevoDateTime.Now
            End If
            Return Me.m_AppointmentRescheduleReasons
        End Get
        Set(value As IList(Of AppointmentRescheduleReason))
            Me.m_AppointmentRescheduleReasons = value
        End Set
    End Property

    Private m_EventTypes As IList(Of EventType)
    ''' <summary>
    ''' Untimed "EventTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property EventTypes As IList(Of EventType)

        Get
            If Me.m_EventTypes Is Nothing Then
                Me.m_EventTypes = DeserializeLookup(Of List(Of EventType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EventTypes"))
            End If

            Return Me.m_EventTypes
        End Get
        Set(value As IList(Of EventType))
            Me.m_EventTypes = value
        End Set
    End Property

    Private m_TrainingEventTypes As IList(Of TrainingEventType)
    ''' <summary>
    ''' Untimed "TrainingEventTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property TrainingEventTypes As IList(Of TrainingEventType)

        Get
            If Me.m_TrainingEventTypes Is Nothing Then
                Me.m_TrainingEventTypes = DeserializeLookup(Of List(Of TrainingEventType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("TrainingEventTypes"))
            End If
            Return Me.m_TrainingEventTypes
        End Get
        Set(value As IList(Of TrainingEventType))
            Me.m_TrainingEventTypes = value
        End Set
    End Property

    Private m_StaffRoleCodes As IList(Of StaffRoleCode)
    ''' <summary>
    ''' Untimed "StaffRoleCodes" lookup.
    ''' </summary>
    <DataMember()> Public Property StaffRoleCodes As IList(Of StaffRoleCode)

        Get
            If Me.m_StaffRoleCodes Is Nothing Then
                Me.m_StaffRoleCodes = DeserializeLookup(Of List(Of StaffRoleCode))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("StaffRoleCodes"))

            End If

            Return Me.m_StaffRoleCodes
        End Get
        Set(value As IList(Of StaffRoleCode))
            Me.m_StaffRoleCodes = value
        End Set
    End Property

    Private m_VendorRepresentativeTypes As IList(Of VendorRepresentativeType)
    ''' <summary>
    ''' Untimed "VendorRepresentativeTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorRepresentativeTypes As IList(Of VendorRepresentativeType)

        Get
            If Me.m_VendorRepresentativeTypes Is Nothing Then
                Me.m_VendorRepresentativeTypes = DeserializeLookup(Of List(Of VendorRepresentativeType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorRepresentativeTypes"))
            End If

            Return Me.m_VendorRepresentativeTypes
        End Get
        Set(value As IList(Of VendorRepresentativeType))
            Me.m_VendorRepresentativeTypes = value
        End Set
    End Property

    Private m_NonAnalysisOpenInvestigationReasons As IList(Of NonAnalysisOpenInvestigationReason)
    ''' <summary>
    ''' Untimed "NonAnalysisOpenInvestigationReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property NonAnalysisOpenInvestigationReasons As IList(Of NonAnalysisOpenInvestigationReason)

        Get
            If Me.m_NonAnalysisOpenInvestigationReasons Is Nothing Then
                Me.m_NonAnalysisOpenInvestigationReasons = DeserializeLookup(Of List(Of NonAnalysisOpenInvestigationReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("NonAnalysisOpenInvestigationReasons"))
            End If

            Return Me.m_NonAnalysisOpenInvestigationReasons
        End Get
        Set(value As IList(Of NonAnalysisOpenInvestigationReason))
            Me.m_NonAnalysisOpenInvestigationReasons = value
        End Set
    End Property

    Private m_MedicaidVerificationResponses As IList(Of MedicaidVerificationResponse)
    ''' <summary>
    ''' Untimed "MedicaidVerificationResponses" lookup.
    ''' </summary>
    <DataMember()> Public Property MedicaidVerificationResponses As IList(Of MedicaidVerificationResponse)
        Get
            If Me.m_MedicaidVerificationResponses Is Nothing Then
                Me.m_MedicaidVerificationResponses = DeserializeLookup(Of List(Of MedicaidVerificationResponse))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MedicaidVerificationResponses"))
            End If
            Return Me.m_MedicaidVerificationResponses
        End Get
        Set(value As IList(Of MedicaidVerificationResponse))
            Me.m_MedicaidVerificationResponses = value
        End Set
    End Property

    Private m_ExpenseReportStatuses As IList(Of ExpenseReportStatus)
    ''' <summary>
    ''' Untimed "ExpenseReportStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ExpenseReportStatuses As IList(Of ExpenseReportStatus)

        Get
            If Me.m_ExpenseReportStatuses Is Nothing Then
                Me.m_ExpenseReportStatuses = DeserializeLookup(Of List(Of ExpenseReportStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ExpenseReportStatuses"))
            End If

            Return Me.m_ExpenseReportStatuses
        End Get
        Set(value As IList(Of ExpenseReportStatus))
            Me.m_ExpenseReportStatuses = value
        End Set
    End Property

    Private m_PotentialEligibleType As IList(Of PotentialEligibleType)
    ''' <summary>
    ''' Untimed "PotentialEligibleType" lookup.
    ''' </summary>
    <DataMember()> Public Property PotentialEligibleType As IList(Of PotentialEligibleType)
        Get
            If Me.m_PotentialEligibleType Is Nothing Then
                Me.m_PotentialEligibleType = DeserializeLookup(Of List(Of PotentialEligibleType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PotentialEligibleType"))
            End If

            Return Me.m_PotentialEligibleType
        End Get
        Set(value As IList(Of PotentialEligibleType))
            Me.m_PotentialEligibleType = value
        End Set
    End Property

    Private m_MedicaidBillingDetailStatuses As IList(Of MedicaidBillingDetailStatus)
    ''' <summary>
    ''' Untimed "MedicaidBillingDetailStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property MedicaidBillingDetailStatuses As IList(Of MedicaidBillingDetailStatus)
        Get
            If Me.m_MedicaidBillingDetailStatuses Is Nothing Then
                Me.m_MedicaidBillingDetailStatuses = DeserializeLookup(Of List(Of MedicaidBillingDetailStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MedicaidBillingDetailStatuses"))
            End If
            Return Me.m_MedicaidBillingDetailStatuses
        End Get
        Set(value As IList(Of MedicaidBillingDetailStatus))
            Me.m_MedicaidBillingDetailStatuses = value
        End Set
    End Property

    Private m_CaseInvestigationReasons As IList(Of CaseInvestigationReason)
    ''' <summary>
    ''' Untimed "CaseInvestigationReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property CaseInvestigationReasons As IList(Of CaseInvestigationReason)
        Get
            If Me.m_CaseInvestigationReasons Is Nothing Then
                Me.m_CaseInvestigationReasons = DeserializeLookup(Of List(Of CaseInvestigationReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CaseInvestigationReasons"))
            End If
            Return Me.m_CaseInvestigationReasons
        End Get
        Set(value As IList(Of CaseInvestigationReason))
            Me.m_CaseInvestigationReasons = value
        End Set
    End Property

    Private m_SanctionStatuses As IList(Of SanctionStatus)
    ''' <summary>
    ''' Timed "SanctionStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property SanctionStatuses As IList(Of SanctionStatus)

        Get
            If Me.m_SanctionStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctSanctionStatuses) > m_RefreshTimeLimit Then
                Me.m_SanctionStatuses = DeserializeLookup(Of List(Of SanctionStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SanctionStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctSanctionStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_SanctionStatuses
        End Get
        Set(value As IList(Of SanctionStatus))
            Me.m_SanctionStatuses = value
        End Set
    End Property

    Private m_CaseFileFinalAssessments As IList(Of CaseFileFinalAssessment)
    ''' <summary>
    ''' Timed "CaseFileFinalAssessments" lookup.
    ''' </summary>
    <DataMember()> Public Property CaseFileFinalAssessments As IList(Of CaseFileFinalAssessment)

        Get
            If Me.m_CaseFileFinalAssessments Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCaseFileFinalAssessments) > m_RefreshTimeLimit Then
                Me.m_CaseFileFinalAssessments = DeserializeLookup(Of List(Of CaseFileFinalAssessment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CaseFileFinalAssessments"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCaseFileFinalAssessments) = TormevoDateTime.Now
            End If
            Return Me.m_CaseFileFinalAssessments
        End Get
        Set(value As IList(Of CaseFileFinalAssessment))
            Me.m_CaseFileFinalAssessments = value
        End Set
    End Property

    Private m_SanctionTerms As IList(Of SanctionTerm)
    ''' <summary>
    ''' Untimed "SanctionTerms" lookup.
    ''' </summary>
    <DataMember()> Public Property SanctionTerms As IList(Of SanctionTerm)

        Get
            If Me.m_SanctionTerms Is Nothing Then
                Me.m_SanctionTerms = DeserializeLookup(Of List(Of SanctionTerm))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SanctionTerms"))
            End If

            Return Me.m_SanctionTerms
        End Get
        Set(value As IList(Of SanctionTerm))
            Me.m_SanctionTerms = value
        End Set
    End Property

    Private m_SanctionTypes As IList(Of SanctionType)
    ''' <summary>
    ''' Untimed "SanctionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property SanctionTypes As IList(Of SanctionType)

        Get
            If Me.m_SanctionTypes Is Nothing Then
                Me.m_SanctionTypes = DeserializeLookup(Of List(Of SanctionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SanctionTypes"))
            End If

            Return Me.m_SanctionTypes
        End Get
        Set(value As IList(Of SanctionType))
            Me.m_SanctionTypes = value
        End Set
    End Property

    Private m_CaseAppealReasons As IList(Of CaseAppealReason)
    ''' <summary>
    ''' Untimed "CaseAppealReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property CaseAppealReasons As IList(Of CaseAppealReason)
        Get
            If Me.m_CaseAppealReasons Is Nothing Then
                Me.m_CaseAppealReasons = DeserializeLookup(Of List(Of CaseAppealReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CaseAppealReasons"))
            End If

            Return Me.m_CaseAppealReasons
        End Get
        Set(value As IList(Of CaseAppealReason))
            Me.m_CaseAppealReasons = value
        End Set
    End Property

    Private m_CaseAppealStatuses As IList(Of CaseAppealStatus)
    ''' <summary>
    ''' Timed "CaseAppealStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property CaseAppealStatuses As IList(Of CaseAppealStatus)

        Get
            If Me.m_CaseAppealStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCaseAppealStatuses) > m_RefreshTimeLimit Then
                Me.m_CaseAppealStatuses = DeserializeLookup(Of List(Of CaseAppealStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CaseAppealStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCaseAppealStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_CaseAppealStatuses
        End Get
        Set(value As IList(Of CaseAppealStatus))
            Me.m_CaseAppealStatuses = value
        End Set
    End Property

    Private m_DashboardTypes As IList(Of DashboardType)
    ''' <summary>
    ''' Untimed "DashboardTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property DashboardTypes As IList(Of DashboardType)

        Get
            If Me.m_DashboardTypes Is Nothing Then
                Me.m_DashboardTypes = DeserializeLookup(Of List(Of DashboardType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("DashboardTypes"))
            End If
            Return Me.m_DashboardTypes
        End Get
        Set(value As IList(Of DashboardType))
            Me.m_DashboardTypes = value
        End Set
    End Property

    Private m_WaitListRemovalReasons As IList(Of WaitListRemovalReason)
    ''' <summary>
    ''' Timed "WaitListRemovalReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property WaitListRemovalReasons As IList(Of WaitListRemovalReason)

        Get
            If Me.m_WaitListRemovalReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctWaitListRemovalReasons) > m_RefreshTimeLimit Then
                Me.m_WaitListRemovalReasons = DeserializeLookup(Of List(Of WaitListRemovalReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("WaitListRemovalReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctWaitListRemovalReasons) = TormevoDateTime.Now
            End If
            Return Me.m_WaitListRemovalReasons
        End Get
        Set(value As IList(Of WaitListRemovalReason))
            Me.m_WaitListRemovalReasons = value
        End Set
    End Property

    Private m_OrganizationTypes As IList(Of OrganizationType)
    ''' <summary>
    ''' Timed "OrganizationTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property OrganizationTypes As IList(Of OrganizationType)

        Get
            If Me.m_OrganizationTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctOrganizationTypes) > m_RefreshTimeLimit Then
                Me.m_OrganizationTypes = DeserializeLookup(Of List(Of OrganizationType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("OrganizationTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctOrganizationTypes) = TormevoDateTime.Now
            End If
            Return Me.m_OrganizationTypes
        End Get
        Set(value As IList(Of OrganizationType))
            Me.m_OrganizationTypes = value
        End Set
    End Property

    Private m_OutreachOrganizationTypes As IList(Of OutreachOrganizationType)
    ''' <summary>
    ''' Timed "OutreachOrganizationTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property OutreachOrganizationTypes As IList(Of OutreachOrganizationType)
        Get
            If Me.m_OutreachOrganizationTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctOutreachOrganizationTypes) > m_RefreshTimeLimit Then
                Me.m_OutreachOrganizationTypes = DeserializeLookup(Of List(Of OutreachOrganizationType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("OutreachOrganizationTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctOutreachOrganizationTypes) = TormevoDateTime.Now
            End If
            Return Me.m_OutreachOrganizationTypes
        End Get
        Set(value As IList(Of OutreachOrganizationType))
            Me.m_OutreachOrganizationTypes = value
        End Set
    End Property

    Private m_OutreachOrganizationSiteTypes As IList(Of OutreachOrganizationSiteType)
    ''' <summary>
    ''' Timed "OutreachOrganizationSiteTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property OutreachOrganizationSiteTypes As IList(Of OutreachOrganizationSiteType)
        Get
            If Me.m_OutreachOrganizationSiteTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctOutreachOrganizationSiteTypes) > m_RefreshTimeLimit Then
                Me.m_OutreachOrganizationSiteTypes = DeserializeLookup(Of List(Of OutreachOrganizationSiteType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("OutreachOrganizationSiteTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctOutreachOrganizationSiteTypes) = TormevoDateTime.Now
            End If
            Return Me.m_OutreachOrganizationSiteTypes
        End Get
        Set(value As IList(Of OutreachOrganizationSiteType))
            Me.m_OutreachOrganizationSiteTypes = value
        End Set
    End Property

    Private m_OutreachIndividualCommunicationPreferences As IList(Of OutreachIndividualCommunicationPreference)
    ''' <summary>
    ''' Untimed "OutreachIndividualCommunicationPreferences" lookup.
    ''' </summary>
    <DataMember()> Public Property OutreachIndividualCommunicationPreferences As IList(Of OutreachIndividualCommunicationPreference)
        Get
            If Me.m_OutreachIndividualCommunicationPreferences Is Nothing Then
                Me.m_OutreachIndividualCommunicationPreferences = DeserializeLookup(Of List(Of OutreachIndividualCommunicationPreference))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("OutreachIndividualCommunicationPreferences"))
            End If

            Return Me.m_OutreachIndividualCommunicationPreferences
        End Get
        Set(value As IList(Of OutreachIndividualCommunicationPreference))
            Me.m_OutreachIndividualCommunicationPreferences = value
        End Set
    End Property

    Private m_Regions As IList(Of Region)
    ''' <summary>
    ''' Timed "Regions" lookup aged by ctRegions.
    ''' </summary>
    <DataMember()> Public Property Regions As IList(Of Region)
        Get
            If Me.m_Regions Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctRegions) > m_RefreshTimeLimit Then
                Me.m_Regions = DeserializeLookup(Of List(Of Region))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("Regions"))
                m_ConfigurationTablesList(ConfigurationEntities.ctRegions) = TormevoDateTime.Now
            End If
            Return Me.m_Regions
        End Get
        Set(value As IList(Of Region))
            Me.m_Regions = value
        End Set
    End Property

    Private m_StaffEventStatuses As IList(Of Lookup.StaffEventStatus)
    ''' <summary>
    ''' Untimed list of Lookup.StaffEventStatus.
    ''' </summary>
    <DataMember()> Public Property StaffEventStatuses As IList(Of Lookup.StaffEventStatus)
        Get
            If Me.m_StaffEventStatuses Is Nothing Then
                Me.m_StaffEventStatuses = DeserializeLookup(Of List(Of Lookup.StaffEventStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("StaffEventStatuses"))
            End If

            Return Me.m_StaffEventStatuses
        End Get
        Set(value As IList(Of Lookup.StaffEventStatus))
            Me.m_StaffEventStatuses = value
        End Set
    End Property

    Private m_StaffTrainingStatuses As IList(Of Lookup.StaffTrainingStatus)
    ''' <summary>
    ''' Untimed list of Lookup.StaffTrainingStatus.
    ''' </summary>
    <DataMember()> Public Property StaffTrainingStatuses As IList(Of Lookup.StaffTrainingStatus)
        Get
            If Me.m_StaffTrainingStatuses Is Nothing Then
                Me.m_StaffTrainingStatuses = DeserializeLookup(Of List(Of Lookup.StaffTrainingStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("StaffTrainingStatuses"))
            End If

            Return Me.m_StaffTrainingStatuses
        End Get
        Set(value As IList(Of Lookup.StaffTrainingStatus))
            Me.m_StaffTrainingStatuses = value
        End Set
    End Property

    Private m_EBTRedemptionTransactionTypes As IList(Of EBTRedemptionTransactionType)
    ''' <summary>
    ''' Untimed "EBTRedemptionTransactionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property EBTRedemptionTransactionTypes As IList(Of EBTRedemptionTransactionType)

        Get
            If Me.m_EBTRedemptionTransactionTypes Is Nothing Then
                Me.m_EBTRedemptionTransactionTypes = DeserializeLookup(Of List(Of EBTRedemptionTransactionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EBTRedemptionTransactionTypes"))
            End If
            Return Me.m_EBTRedemptionTransactionTypes
        End Get
        Set(value As IList(Of EBTRedemptionTransactionType))
            Me.m_EBTRedemptionTransactionTypes = value
        End Set
    End Property

    Private m_EBTErrorCodes As IList(Of EBTErrorCode)
    ''' <summary>
    ''' Untimed "EBTErrorCodes" lookup.
    ''' </summary>
    <DataMember()> Public Property EBTErrorCodes As IList(Of EBTErrorCode)

        Get
            If Me.m_EBTErrorCodes Is Nothing Then
                Me.m_EBTErrorCodes = DeserializeLookup(Of List(Of EBTErrorCode))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EBTErrorCodes"))
            End If
            Return Me.m_EBTErrorCodes
        End Get
        Set(value As IList(Of EBTErrorCode))
            Me.m_EBTErrorCodes = value
        End Set
    End Property

    Private m_EbtMessageTypes As IList(Of EbtMessageType)
    ''' <summary>
    ''' Untimed "EbtMessageTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property EbtMessageTypes As IList(Of EbtMessageType)

        Get
            If Me.m_EbtMessageTypes Is Nothing Then
                Me.m_EbtMessageTypes = DeserializeLookup(Of List(Of EbtMessageType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EbtMessageTypes"))
            End If
            Return Me.m_EbtMessageTypes
        End Get
        Set(value As IList(Of EbtMessageType))
            Me.m_EbtMessageTypes = value
        End Set
    End Property

    Private m_AltitudeBloodWorkAdjustments As IList(Of AltitudeBloodWorkAdjustment)
    ''' <summary>
    ''' Untimed "AltitudeBloodWorkAdjustments" lookup.
    ''' </summary>
    <DataMember()> Public Property AltitudeBloodWorkAdjustments As IList(Of AltitudeBloodWorkAdjustment)

        Get
            If Me.m_AltitudeBloodWorkAdjustments Is Nothing Then
                Me.m_AltitudeBloodWorkAdjustments = DeserializeLookup(Of List(Of AltitudeBloodWorkAdjustment))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AltitudeBloodWorkAdjustments"))
            End If

            Return Me.m_AltitudeBloodWorkAdjustments
        End Get
        Set(value As IList(Of AltitudeBloodWorkAdjustment))
            Me.m_AltitudeBloodWorkAdjustments = value
        End Set
    End Property

    Private m_LocalAgencyAndClinicAnalysisReportTypes As IList(Of LocalAgencyAndClinicAnalysisReportType)
    ''' <summary>
    ''' Untimed "LocalAgencyAndClinicAnalysisReportTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property LocalAgencyAndClinicAnalysisReportTypes As IList(Of LocalAgencyAndClinicAnalysisReportType)

        Get
            If Me.m_LocalAgencyAndClinicAnalysisReportTypes Is Nothing Then
                Me.m_LocalAgencyAndClinicAnalysisReportTypes = DeserializeLookup(Of List(Of LocalAgencyAndClinicAnalysisReportType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("LocalAgencyAndClinicAnalysisReportTypes"))
            End If

            Return Me.m_LocalAgencyAndClinicAnalysisReportTypes
        End Get
        Set(value As IList(Of LocalAgencyAndClinicAnalysisReportType))
            Me.m_LocalAgencyAndClinicAnalysisReportTypes = value
        End Set
    End Property

    Private m_StaffEducationStatuses As IList(Of StaffEducationStatus)
    ''' <summary>
    ''' Untimed "StaffEducationStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property StaffEducationStatuses As IList(Of StaffEducationStatus)

        Get
            If Me.m_StaffEducationStatuses Is Nothing Then
                Me.m_StaffEducationStatuses = DeserializeLookup(Of List(Of StaffEducationStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("StaffEducationStatuses"))
            End If

            Return Me.m_StaffEducationStatuses
        End Get
        Set(value As IList(Of StaffEducationStatus))
            Me.m_StaffEducationStatuses = value
        End Set
    End Property

    Private m_PrintLabelTypes As IList(Of PrintLabelType)
    ''' <summary>
    ''' Untimed "PrintLabelTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property PrintLabelTypes As IList(Of PrintLabelType)

        Get
            If Me.m_PrintLabelTypes Is Nothing Then
                Me.m_PrintLabelTypes = DeserializeLookup(Of List(Of PrintLabelType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PrintLabelTypes"))
            End If
            Return Me.m_PrintLabelTypes
        End Get
        Set(value As IList(Of PrintLabelType))
            Me.m_PrintLabelTypes = value
        End Set
    End Property

    Private m_AutomatedProcessingTypes As IList(Of Lookup.AutomatedProcessingType)
    ''' <summary>
    ''' Untimed list of Lookup.AutomatedProcessingType.
    ''' </summary>
    <DataMember()> Public Property AutomatedProcessingTypes As IList(Of Lookup.AutomatedProcessingType)

        Get
            If Me.m_AutomatedProcessingTypes Is Nothing Then
                Me.m_AutomatedProcessingTypes = DeserializeLookup(Of List(Of Lookup.AutomatedProcessingType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("AutomatedProcessingTypes"))
            End If
            Return Me.m_AutomatedProcessingTypes
        End Get
        Set(value As IList(Of Lookup.AutomatedProcessingType))
            Me.m_AutomatedProcessingTypes = value
        End Set
    End Property

    Private m_EBTBenefitReconciliationExceptions As IList(Of EBTBenefitReconciliationException)
    ''' <summary>
    ''' Untimed list whose service key is the singular "EBTBenefitReconciliationException", unlike
    ''' the plural property name.
    ''' </summary>
    <DataMember()> Public Property EBTBenefitReconciliationExceptions As IList(Of EBTBenefitReconciliationException)

        Get
            If Me.m_EBTBenefitReconciliationExceptions Is Nothing Then
                Me.m_EBTBenefitReconciliationExceptions = DeserializeLookup(Of List(Of EBTBenefitReconciliationException))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EBTBenefitReconciliationException"))
            End If
            Return Me.m_EBTBenefitReconciliationExceptions
        End Get
        Set(value As IList(Of EBTBenefitReconciliationException))
            Me.m_EBTBenefitReconciliationExceptions = value
        End Set
    End Property

    Private m_VendorTerminationReasons As IList(Of VendorTerminationReason)
    ''' <summary>
    ''' Timed "VendorTerminationReasons" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorTerminationReasons As IList(Of VendorTerminationReason)
        Get
            If Me.m_VendorTerminationReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVendorTerminationReasons) > m_RefreshTimeLimit Then
                Me.m_VendorTerminationReasons = DeserializeLookup(Of List(Of VendorTerminationReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorTerminationReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVendorTerminationReasons) = TormevoDateTime.Now
            End If
            Return Me.m_VendorTerminationReasons
        End Get
        Set(value As IList(Of VendorTerminationReason))
            Me.m_VendorTerminationReasons = value
        End Set
    End Property

    Private m_VendorTrainingLocations As IList(Of VendorTrainingLocation)
    ''' <summary>
    ''' Timed "VendorTrainingLocations" lookup.
    ''' </summary>
    <DataMember()> Public Property VendorTrainingLocations As IList(Of VendorTrainingLocation)
        Get
            If Me.m_VendorTrainingLocations Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctVendorTrainingLocations) > m_RefreshTimeLimit Then
                Me.m_VendorTrainingLocations = DeserializeLookup(Of List(Of VendorTrainingLocation))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("VendorTrainingLocations"))
                m_ConfigurationTablesList(ConfigurationEntities.ctVendorTrainingLocations) = TormevoDateTime.Now
            End If
            Return Me.m_VendorTrainingLocations
        End Get
        Set(value As IList(Of VendorTrainingLocation))
            Me.m_VendorTrainingLocations = value
        End Set
    End Property

    Private m_EBTBenefitReconciliationExceptionOutcomes As IList(Of EBTBenefitReconciliationExceptionOutcome)
    ''' <summary>
    ''' Timed list fetched under the singular key "EBTBenefitReconciliationExceptionOutcome" and
    ''' aged by ctEBTBenefitReconciliationExceptionOutcome.
    ''' </summary>
    <DataMember()> Public Property EBTBenefitReconciliationExceptionOutcomes As IList(Of EBTBenefitReconciliationExceptionOutcome)

        Get
            If Me.m_EBTBenefitReconciliationExceptionOutcomes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctEBTBenefitReconciliationExceptionOutcome) > m_RefreshTimeLimit Then
                Me.m_EBTBenefitReconciliationExceptionOutcomes = DeserializeLookup(Of List(Of EBTBenefitReconciliationExceptionOutcome))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EBTBenefitReconciliationExceptionOutcome"))
                m_ConfigurationTablesList(ConfigurationEntities.ctEBTBenefitReconciliationExceptionOutcome) = TormevoDateTime.Now
            End If
            Return Me.m_EBTBenefitReconciliationExceptionOutcomes
        End Get
        Set(value As IList(Of EBTBenefitReconciliationExceptionOutcome))
            Me.m_EBTBenefitReconciliationExceptionOutcomes = value
        End Set
    End Property

    Private m_EBTRejectionReasons As IList(Of EBTRejectionReason)
    ''' <summary>
    ''' Timed "EBTRejectionReasons" lookup whose clock entry is the singular ctEBTRejectionReason.
    ''' </summary>
    <DataMember()> Public Property EBTRejectionReasons As IList(Of EBTRejectionReason)
        Get
            If Me.m_EBTRejectionReasons Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctEBTRejectionReason) > m_RefreshTimeLimit Then
                Me.m_EBTRejectionReasons = DeserializeLookup(Of List(Of EBTRejectionReason))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("EBTRejectionReasons"))
                m_ConfigurationTablesList(ConfigurationEntities.ctEBTRejectionReason) = TormevoDateTime.Now
            End If
            Return Me.m_EBTRejectionReasons
        End Get
        Set(value As IList(Of EBTRejectionReason))
            Me.m_EBTRejectionReasons = value
        End Set
    End Property

    Private m_InventoryAuditPriceFactorLevels As IList(Of InventoryAuditPriceFactorLevels)
    ''' <summary>
    ''' Untimed list of InventoryAuditPriceFactorLevels items, a type name that is itself plural.
    ''' </summary>
    <DataMember()> Public Property InventoryAuditPriceFactorLevels As IList(Of InventoryAuditPriceFactorLevels)

        Get
            If Me.m_InventoryAuditPriceFactorLevels Is Nothing Then
                Me.m_InventoryAuditPriceFactorLevels = DeserializeLookup(Of List(Of InventoryAuditPriceFactorLevels))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryAuditPriceFactorLevels"))
            End If
            Return Me.m_InventoryAuditPriceFactorLevels
        End Get
        Set(value As IList(Of InventoryAuditPriceFactorLevels))
            Me.m_InventoryAuditPriceFactorLevels = value
        End Set
    End Property

    Private m_InventoryAuditDataSources As IList(Of InventoryAuditDataSources)
    ''' <summary>
    ''' Untimed list of InventoryAuditDataSources items.
    ''' </summary>
    <DataMember()> Public Property InventoryAuditDataSources As IList(Of InventoryAuditDataSources)

        Get
            If Me.m_InventoryAuditDataSources Is Nothing Then
                Me.m_InventoryAuditDataSources = DeserializeLookup(Of List(Of InventoryAuditDataSources))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("InventoryAuditDataSources"))
            End If
            Return Me.m_InventoryAuditDataSources
        End Get
        Set(value As IList(Of InventoryAuditDataSources))
            Me.m_InventoryAuditDataSources = value
        End Set
    End Property

    Private m_ThirdPartyBillingParties As IList(Of ThirdPartyBillingParty)
    ''' <summary>
    ''' Untimed "ThirdPartyBillingParties" lookup.
    ''' </summary>
    <DataMember()> Public Property ThirdPartyBillingParties As IList(Of ThirdPartyBillingParty)
        Get
            If Me.m_ThirdPartyBillingParties Is Nothing Then
                Me.m_ThirdPartyBillingParties = DeserializeLookup(Of List(Of ThirdPartyBillingParty))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ThirdPartyBillingParties"))
            End If
            Return Me.m_ThirdPartyBillingParties
        End Get
        Set(value As IList(Of ThirdPartyBillingParty))
            Me.m_ThirdPartyBillingParties = value
        End Set
    End Property

    Private m_SanctionTransactionTypes As IList(Of SanctionTransactionType)
    ''' <summary>
    ''' Untimed "SanctionTransactionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property SanctionTransactionTypes As IList(Of SanctionTransactionType)

        Get
            If Me.m_SanctionTransactionTypes Is Nothing Then
                Me.m_SanctionTransactionTypes = DeserializeLookup(Of List(Of SanctionTransactionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("SanctionTransactionTypes"))
            End If
            Return Me.m_SanctionTransactionTypes
        End Get
        Set(value As IList(Of SanctionTransactionType))
            Me.m_SanctionTransactionTypes = value
        End Set
    End Property

    Private _IsFoodLoaded As Boolean
    ''' <summary>
    ''' Plain flag with no DataMember. Initialize sets it to False before the background food load
    ''' starts, and the task continuation sets it to True on whatever instance _Current holds when
    ''' that continuation runs.
    ''' </summary>
    Public Property IsFoodLoaded() As Boolean
        Get
            Return _IsFoodLoaded
        End Get
        Set(value As Boolean)
            _IsFoodLoaded = value
        End Set
    End Property


    Private m_AddressCounties As IList(Of County)
    ''' <summary>
    ''' Untimed, but unlike the other lookups it takes the typed list directly from GetAllCounties
    ''' instead of deserializing a payload.
    ''' </summary>
    <DataMember()> Public Property AddressCounties As IList(Of County)
        Get
            If Me.m_AddressCounties Is Nothing Then
                Me.m_AddressCounties = DataServicesFactory.GetCommonDataservice.GetAllCounties
            End If

            Return Me.m_AddressCounties
        End Get
        Set(value As IList(Of County))
            Me.m_AddressCounties = value
        End Set
    End Property

    Private m_CheckTemplates As IList(Of CheckTemplate)
    ''' <summary>
    ''' Timed "CheckTemplates" lookup.
    ''' </summary>
    <DataMember()> Public Property CheckTemplates As IList(Of CheckTemplate)

        Get
            If Me.m_CheckTemplates Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctCheckTemplates) > m_RefreshTimeLimit Then
                Me.m_CheckTemplates = DeserializeLookup(Of List(Of CheckTemplate))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("CheckTemplates"))
                m_ConfigurationTablesList(ConfigurationEntities.ctCheckTemplates) = TormevoDateTime.Now
            End If
            Return Me.m_CheckTemplates
        End Get
        Set(value As IList(Of CheckTemplate))
            Me.m_CheckTemplates = value
        End Set
    End Property

    Private m_Fonts As IList(Of Font)
    ''' <summary>
    ''' Timed "Fonts" lookup aged by ctfonts.
    ''' </summary>
    <DataMember()> Public Property Fonts As IList(Of Font)

        Get
            If Me.m_Fonts Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctfonts) > m_RefreshTimeLimit Then
                Me.m_Fonts = DeserializeLookup(Of List(Of Font))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("Fonts"))
                m_ConfigurationTablesList(ConfigurationEntities.ctfonts) = TormevoDateTime.Now
            End If
            Return Me.m_Fonts
        End Get
        Set(value As IList(Of Font))
            Me.m_Fonts = value
        End Set
    End Property

    Private m_FontStyles As IList(Of FontStyle)
    ''' <summary>
    ''' Timed "FontStyles" lookup.
    ''' </summary>
    <DataMember()> Public Property FontStyles As IList(Of FontStyle)

        Get
            If Me.m_FontStyles Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFontStyles) > m_RefreshTimeLimit Then
                Me.m_FontStyles = DeserializeLookup(Of List(Of FontStyle))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FontStyles"))
                m_ConfigurationTablesList(ConfigurationEntities.ctFontStyles) = TormevoDateTime.Now
            End If
            Return Me.m_FontStyles
        End Get
        Set(value As IList(Of FontStyle))
            Me.m_FontStyles = value
        End Set
    End Property

    Private m_FontWeights As IList(Of FontWeight)
    ''' <summary>
    ''' Timed "FontWeights" lookup.
    ''' </summary>
    <DataMember()> Public Property FontWeights As IList(Of FontWeight)

        Get
            If Me.m_FontWeights Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctFontWeights) > m_RefreshTimeLimit Then
                Me.m_FontWeights = DeserializeLookup(Of List(Of FontWeight))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("FontWeights"))
                m_ConfigurationTablesList(ConfigurationEntities.ctFontWeights) = TormevoDateTime.Now
            End If
            Return Me.m_FontWeights
        End Get
        Set(value As IList(Of FontWeight))
            Me.m_FontWeights = value
        End Set
    End Property

    Private m_PackageTypes As IList(Of PackageType)
    ''' <summary>
    ''' Timed "PackageTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property PackageTypes As IList(Of PackageType)

        Get
            If Me.m_PackageTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctPackageTypes) > m_RefreshTimeLimit Then
                Me.m_PackageTypes = DeserializeLookup(Of List(Of PackageType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("PackageTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctPackageTypes) = TormevoDateTime.Now
            End If
            Return Me.m_PackageTypes
        End Get
        Set(value As IList(Of PackageType))
            Me.m_PackageTypes = value
        End Set
    End Property

    Private m_MinimumInventoryDefinitionTypes As IList(Of MinimumInventoryDefinitionType)
    ''' <summary>
    ''' Timed "MinimumInventoryDefinitionTypes" lookup.
    ''' </summary>
    <DataMember()> Public Property MinimumInventoryDefinitionTypes As IList(Of MinimumInventoryDefinitionType)

        Get
            If Me.m_MinimumInventoryDefinitionTypes Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctMinimumInventoryDefinitionTypes) > m_RefreshTimeLimit Then
                Me.m_MinimumInventoryDefinitionTypes = DeserializeLookup(Of List(Of MinimumInventoryDefinitionType))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("MinimumInventoryDefinitionTypes"))
                m_ConfigurationTablesList(ConfigurationEntities.ctMinimumInventoryDefinitionTypes) = TormevoDateTime.Now
            End If
            Return Me.m_MinimumInventoryDefinitionTypes
        End Get
        Set(value As IList(Of MinimumInventoryDefinitionType))
            Me.m_MinimumInventoryDefinitionTypes = value
        End Set
    End Property

    Private m_ClinicMonitoringTaskAssessmentStatuses As IList(Of ClinicMonitoringTaskAssessmentStatus)
    ''' <summary>
    ''' Timed "ClinicMonitoringTaskAssessmentStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ClinicMonitoringTaskAssessmentStatuses As IList(Of ClinicMonitoringTaskAssessmentStatus)

        Get
            If Me.m_ClinicMonitoringTaskAssessmentStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctClinicMonitoringTaskAssessmentStatuses) > m_RefreshTimeLimit Then
                Me.m_ClinicMonitoringTaskAssessmentStatuses = DeserializeLookup(Of List(Of ClinicMonitoringTaskAssessmentStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ClinicMonitoringTaskAssessmentStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctClinicMonitoringTaskAssessmentStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_ClinicMonitoringTaskAssessmentStatuses
        End Get
        Set(value As IList(Of ClinicMonitoringTaskAssessmentStatus))
            Me.m_ClinicMonitoringTaskAssessmentStatuses = value
        End Set
    End Property

    Private m_ClinicMonitoringFollowUpStatuses As IList(Of ClinicMonitoringFollowUpStatus)
    ''' <summary>
    ''' Timed "ClinicMonitoringFollowUpStatuses" lookup.
    ''' </summary>
    <DataMember()> Public Property ClinicMonitoringFollowUpStatuses As IList(Of ClinicMonitoringFollowUpStatus)

        Get
            If Me.m_ClinicMonitoringFollowUpStatuses Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(ConfigurationEntities.ctClinicMonitoringFollowUpStatuses) > m_RefreshTimeLimit Then
                Me.m_ClinicMonitoringFollowUpStatuses = DeserializeLookup(Of List(Of ClinicMonitoringFollowUpStatus))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup("ClinicMonitoringFollowUpStatuses"))
                m_ConfigurationTablesList(ConfigurationEntities.ctClinicMonitoringFollowUpStatuses) = TormevoDateTime.Now
            End If
            Return Me.m_ClinicMonitoringFollowUpStatuses
        End Get
        Set(value As IList(Of ClinicMonitoringFollowUpStatus))
            Me.m_ClinicMonitoringFollowUpStatuses = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the shared instance at most once per reset, using a check, a lock and a second
    ''' check. It runs from the Current getter and from Load, and it runs again only after
    ''' ResetConfigurationDataOnLogout clears _Current.
    ''' </summary>
    Private Shared Sub Initialize()
        If _Current Is Nothing Then
            SyncLock _SyncLockObject
                If _Current Is Nothing Then
                    ' _Current must be assigned before LoadConfigurationTablesList, because that
                    ' method writes the timestamp dictionary and refresh limit through _Current.
                    _Current = New Configuration()
                    LoadConfigurationTablesList()
                    ' Reset before the food task starts, so the task's continuation is the only
                    ' place that sets the flag back to True.
                    _Current.IsFoodLoaded = False
                    LoadFoodsAsychronously()
                End If
            End SyncLock
        End If
    End Sub


    ''' <summary>
    ''' Public entry point for building the configuration eagerly, for example at startup, rather
    ''' than on first read of Current.
    ''' </summary>
    Public Shared Sub Load()
        Initialize()
    End Sub

    ''' <summary>
    ''' Runs LoadFood on a thread-pool task and attaches a continuation that marks food as loaded. A
    ''' default ContinueWith runs whether the task completed or faulted, so IsFoodLoaded becomes
    ''' True even when LoadFood throws. The method returns at once without waiting.
    ''' </summary>
    Public Shared Sub LoadFoodsAsychronously()
        Dim action = Sub() Configuration.LoadFood()
        Dim t = Task.Factory.StartNew(action)
        ' The lambda reads _Current when the continuation runs, not when the task started, so
        ' after a reset it targets whichever instance is current then.
        t.ContinueWith(Sub(p) _Current.IsFoodLoaded = True)
    End Sub

    ''' <summary>
    ''' Asks Cache.RetrieveList for the Food list under ctFood and discards the returned value; only
    ''' the side effect of that call matters here.
    ''' </summary>
    Private Shared Sub LoadFood()
        Cache.RetrieveList(Of Food)(ConfigurationEntities.ctFood)
    End Sub

    ''' <summary>
    ''' Seeds a timestamp for every ConfigurationEntities member with the current time, then sets
    ''' m_RefreshTimeLimit from app settings. Because every stamp starts at initialization time, a
    ''' timed list first loaded before the limit passes is still re-fetched at the first read after
    ''' the limit, counted from initialization.
    ''' </summary>
    Private Shared Sub LoadConfigurationTablesList()
        ' Enum.GetValues returns one entry per member name, so two members that share a numeric
        ' value would both appear here.
        Dim enumValues As IEnumerable(Of Integer) = [Enum].GetValues(GetType(ConfigurationEntities)).Cast(Of Integer)()
        _Current.m_ConfigurationTablesList = New Dictionary(Of Integer, DateTime)()
        For Each enumValue As Integer In enumValues
            ' Dictionary.Add throws ArgumentException on a repeated key, so every
            ' ConfigurationEntities member needs a distinct value for initialization to finish.
            _Current.m_ConfigurationTablesList.Add(enumValue, TormevoDateTime.Now())
        Next

        ' Overwrites the shared 60-second starting value. The limit stays zero if the setting
        ' below cannot be converted, and under a zero limit each timed getter fetches again on
        ' every read after any time has passed.
        m_RefreshTimeLimit = New TimeSpan
        Try
            ' AppSettings returns Nothing when the key is absent; that case takes the 120-minute
            ' branch.
            Dim RefreshWaitTime As String = ConfigurationManager.AppSettings.Item("ConfigurationRefreshWaitTimeInMinutes")
            If RefreshWaitTime IsNot Nothing Then
                ' The setting is a number of minutes: "30" gives a 30-minute limit. A non-numeric
                ' value makes CInt throw InvalidCastException. A negative value gives a negative
                ' span, which every elapsed time exceeds, so timed lists would reload on each
                ' read.
                m_RefreshTimeLimit = New TimeSpan(0, CInt(RefreshWaitTime), 0)
            Else
                'this should default to 2 hours
                m_RefreshTimeLimit = New TimeSpan(0, 120, 0)
            End If

        Catch ex As Exception
            ' The exception leaves Initialize after _Current has already been assigned and the
            ' dictionary filled, so later reads of Current return that instance with the zero
            ' limit.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Reset the configuration and force the configuration file to be reloaded from the service 
    ''' on next request.
    ''' </summary>
    Public Sub ResetConfigurationDataOnLogout()
        ' Although this is an instance method, it clears the shared _Current, so the next read of
        ' Current builds a new instance with new stamps and a new limit, and restarts the food
        ' load. References already held to the old instance keep their cached lists.
        _Current = Nothing
    End Sub

    ''' <summary>
    ''' Returns HealthConditions filtered by type, by WIC category, by both or by neither, as deep
    ''' copies with CommentThreadID cleared. Example: (HealthConditionTypeID 5, no category) takes
    ''' the second branch and returns copies of items whose type ID is 5.
    ''' </summary>
    Public Function GetCleanCopyOfHealthConditions(Optional ByVal HealthConditionTypeID As Integer? = Nothing, Optional ByVal WicCategoryID As Byte? = Nothing) As List(Of HealthCondition)

        Dim HealthConditionsToReturn As New List(Of HealthCondition)

        ' HasValue is tested first, so the comparisons inside each lambda always compare two
        ' present values.
        If HealthConditionTypeID.HasValue AndAlso WicCategoryID.HasValue Then
            HealthConditionsToReturn = Me.HealthConditions.Where(Function(m) m.HealthConditionTypeID = HealthConditionTypeID AndAlso m.WICCategoryID = WicCategoryID).ToList()
        ElseIf HealthConditionTypeID.HasValue Then
            HealthConditionsToReturn = Me.HealthConditions.Where(Function(m) m.HealthConditionTypeID = HealthConditionTypeID).ToList()
        ElseIf WicCategoryID.HasValue Then
            HealthConditionsToReturn = Me.HealthConditions.Where(Function(m) m.WICCategoryID = WicCategoryID).ToList()
        Else
            ' ToList creates a new list, but its items are still the cached objects, so the
            ' no-filter branch needs the deep copy below just as the filtered branches do.
            HealthConditionsToReturn = Me.HealthConditions.ToList()
        End If

        'make sure what we just returned is not a reference to our lookup
        If HealthConditionsToReturn.Any Then
            Dim ms As New System.IO.MemoryStream
            ' Serializing the filtered list and deserializing it through DeserializeLookup
            ' produces new HealthCondition objects, so callers can change or clear fields without
            ' touching the cached lookup.
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(ms, HealthConditionsToReturn)
            HealthConditionsToReturn = DeserializeLookup(Of List(Of HealthCondition))(ms.ToArray())
            ' Runs on the copies only; the cached items keep their CommentThreadID values.
            HealthConditionsToReturn.ForEach(Sub(x) x.CommentThreadID = Nothing)
        End If

        Return HealthConditionsToReturn

    End Function

#Region "Configuration Common"
    ''' <summary>
    ''' Maps an entity to its service key for the generic UpdateItems path. Only ctUnitOfMeasure is
    ''' mapped, to "UnitOfMeasures"; any other value throws ArgumentOutOfRangeException. A property
    ''' must therefore be given a Case here before it can switch to UpdateItems.
    ''' </summary>
    Private Function GetConfigurationEntityLookupName(configurationEntity As ConfigurationEntities) As String
        Select Case configurationEntity
            Case ConfigurationEntities.ctUnitOfMeasure
                Return "UnitOfMeasures"
            Case Else
                Throw New ArgumentOutOfRangeException("configurationEntity")
        End Select
    End Function

    ''' <summary>
    ''' Resolves the key for the entity and deserializes the payload as List(Of T); the ModelBase
    ''' constraint matches the one on UpdateItems, which calls it.
    ''' </summary>
    Private Function GetConfigurationEntityLookupItems(Of T As ModelBase)(configurationEntity As ConfigurationEntities) As List(Of T)
        Dim lookupName As String = GetConfigurationEntityLookupName(configurationEntity)
        Return Me.DeserializeLookup(Of List(Of T))(DataServicesFactory.GetCommonDataservice.GetConfigurationLookup(lookupName))
    End Function

    ''' <summary>
    ''' The same staleness rule the inline getters use: True when nothing is held yet or when the
    ''' entity's stamp is strictly older than m_RefreshTimeLimit.
    ''' </summary>
    Private Function PerformSynchronization(Of T As ModelBase)(configurationEntity As ConfigurationEntities, oldItems As IList(Of T)) As Boolean
        Return (oldItems Is Nothing OrElse TormevoDateTime.Now - m_ConfigurationTablesList(configurationEntity) > m_RefreshTimeLimit)
    End Function

    ''' <summary>
    ''' Generic form of the timed getter, used by UnitOfMeasures. Returns oldItems unchanged while
    ''' fresh; otherwise returns what SynchronizeItems builds from oldItems, which may be Nothing on
    ''' the first load, and the newly fetched list.
    ''' </summary>
    Private Function UpdateItems(Of T As ModelBase)(configurationEntity As ConfigurationEntities, oldItems As IList(Of T)) As IList(Of T)
        If Me.PerformSynchronization(configurationEntity, oldItems) Then
            ' Unlike the inline getters, this stamps before fetching, so if the fetch throws while
            ' a list is already held, reads within the limit return the old list without retrying.
            m_ConfigurationTablesList(configurationEntity) = TormevoDateTime.Now
            Return SynchronizeItems(oldItems, Me.GetConfigurationEntityLookupItems(Of T)(configurationEntity))
        Else
            Return oldItems
        End If
    End Function
#End Region

End Class
