' Holds one serializable risk-factor record that ties a risk code to a WIC category, an age
' category, a priority level, an assignment type, an optional pair of thresholds and an effective
' date. Each link is stored as a DataMember ID. A matching property turns the ID into an object on
' its first read, using Single over a shared list, and keeps that object in a private field.
' Setters write the ID and the object together. The shared RiskFactors property returns the cached
' list of all records.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract()>
Public Class RiskFactor
    Inherits ModelBase

    <DataMember()>
    Public Property RiskFactorAssignmentTypeID As Integer

    <DataMember()>
    Public Property PriorityLevelID As Integer

    <DataMember()>
    Public Property RiskScore As Integer? = 0

    ''' <summary>
    ''' Nothing here means no assignment threshold is linked; the AssignmentThreshold getter then
    ''' returns Nothing.
    ''' </summary>
    <DataMember()>
    Public Property AssignmentThresholdID As Integer?

    <DataMember()>
    Public Property WICCategoryID As Integer

    <DataMember()>
    Public Property RiskAgeCategoryID As Integer

    <DataMember()>
    Public Property HighRiskThresholdID As Integer?

    <DataMember()>
    Public Property RiskCodeID As Integer

    ''' <summary>
    ''' The date from which these thresholds apply (WICCategoryRiskCode.RiskCodeThresholds).
    ''' </summary>
    <DataMember()>
    Public Property EffectiveDate As Date

    ''' <summary>
    ''' This field has no DataMember, so it is not serialized; after a round trip it is rebuilt from
    ''' RiskCodeID on the next read.
    ''' </summary>
    Private m_RiskCode As RiskCode
    Public Property RiskCode As RiskCode
        Get
            ' An ID of 0 counts as unlinked, so the getter returns Nothing without a lookup.
            ' Single throws if no code, or more than one, has the ID.
            If m_RiskCode Is Nothing AndAlso RiskCodeID <> 0 Then
                ' The object is looked up only while the field is empty. Assigning RiskCodeID
                ' directly afterwards does not refresh it, so later reads still return the object
                ' cached before.
                m_RiskCode = RiskCode.RiskCodes.Single(Function(_Item) _Item.ID = RiskCodeID)
            End If
            Return m_RiskCode
        End Get
        Set(value As RiskCode)
            ' Nothing is refused here, so a link can be cleared only by setting RiskCodeID to
            ' 0. The setter writes the ID and keeps the object for later reads.
            If value IsNot Nothing Then
                RiskCodeID = value.ID
                m_RiskCode = value
            Else
                ' A Nothing value is rejected with ArgumentException, and the current ID and
                ' cached object are left as they were.
                Throw New ArgumentException()
            End If
        End Set
    End Property

    Private m_PriorityLevel As Lookup.PriorityLevel
    Public Property PriorityLevel As Lookup.PriorityLevel
        Get
            If m_PriorityLevel Is Nothing AndAlso PriorityLevelID <> 0 Then
                ' Priority levels come from the current configuration's list, not from a shared
                ' list on a model type.
                m_PriorityLevel = Configuration.Current.PriorityLevels.Single(Function(_Item) _Item.ID = PriorityLevelID)
            End If
            Return m_PriorityLevel
        End Get
        Set(value As Lookup.PriorityLevel)
            If value IsNot Nothing Then
                PriorityLevelID = value.ID
                m_PriorityLevel = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property

    Private m_RiskFactorAssignmentType As Lookup.RiskFactorAssignmentType
    Public Property RiskFactorAssignmentType As Lookup.RiskFactorAssignmentType
        Get
            If m_RiskFactorAssignmentType Is Nothing AndAlso RiskFactorAssignmentTypeID <> 0 Then
                m_RiskFactorAssignmentType = Configuration.Current.RiskFactorAssignmentTypes.Single(Function(_Item) _Item.ID = RiskFactorAssignmentTypeID)
            End If
            Return m_RiskFactorAssignmentType
        End Get
        Set(value As Lookup.RiskFactorAssignmentType)
            If value IsNot Nothing Then
                RiskFactorAssignmentTypeID = value.ID
                m_RiskFactorAssignmentType = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property

    Private m_HighRiskThreshold As RiskThreshold
    Public Property HighRiskThreshold As RiskThreshold
        Get
            ' The ID is nullable, so a missing high-risk threshold is Nothing, not 0. Otherwise
            ' the getter follows the lazy lookup used for the other links.
            If m_HighRiskThreshold Is Nothing AndAlso HighRiskThresholdID IsNot Nothing Then m_HighRiskThreshold = RiskThreshold.RiskThresholds.Single(Function(_Item) _Item.ID = HighRiskThresholdID)
            Return m_HighRiskThreshold
        End Get
        Set(value As RiskThreshold)
            ' Unlike the other link setters, Nothing is accepted. For example, setting Nothing
            ' leaves both the field and HighRiskThresholdID as Nothing, and the getter then
            ' returns Nothing.
            m_HighRiskThreshold = value
            If value IsNot Nothing Then HighRiskThresholdID = value.ID Else HighRiskThresholdID = Nothing
        End Set
    End Property

    Private m_AssignmentThreshold As RiskThreshold
    Public Property AssignmentThreshold As RiskThreshold
        Get
            If m_AssignmentThreshold Is Nothing AndAlso AssignmentThresholdID IsNot Nothing Then m_AssignmentThreshold = RiskThreshold.RiskThresholds.Single(Function(_Item) _Item.ID = AssignmentThresholdID)
            Return m_AssignmentThreshold
        End Get
        Set(value As RiskThreshold)
            ' Clearing works the same way as for HighRiskThreshold: setting Nothing sets
            ' AssignmentThresholdID to Nothing.
            m_AssignmentThreshold = value
            If value IsNot Nothing Then AssignmentThresholdID = value.ID Else AssignmentThresholdID = Nothing
        End Set
    End Property

    Private m_WICCategory As Lookup.WICCategory
    Public Property WICCategory As Lookup.WICCategory
        Get
            If m_WICCategory Is Nothing AndAlso WICCategoryID <> 0 Then
                m_WICCategory = Configuration.Current.WICCategories.Single(Function(_Item) _Item.ID = WICCategoryID)
            End If
            Return m_WICCategory
        End Get
        Set(value As Lookup.WICCategory)
            If value IsNot Nothing Then
                WICCategoryID = value.ID
                m_WICCategory = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property

    Private m_RiskAgeCategory As Lookup.RiskAgeCategory
    Public Property RiskAgeCategory As Lookup.RiskAgeCategory
        Get
            If m_RiskAgeCategory Is Nothing AndAlso RiskAgeCategoryID <> 0 Then
                m_RiskAgeCategory = Configuration.Current.RiskAgeCategories.Single(Function(_Item) _Item.ID = RiskAgeCategoryID)
            End If
            Return m_RiskAgeCategory
        End Get
        Set(value As Lookup.RiskAgeCategory)
            If value IsNot Nothing Then
                RiskAgeCategoryID = value.ID
                m_RiskAgeCategory = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assignment type 1 marks a factor that the system assigns itself; such factors are never
    ''' offered for manual choice (RiskContact.GetAvailableRiskCode).
    ''' </summary>
    Public ReadOnly Property IsSystemAssigned As Boolean
        Get
            ' Only the ID is compared, so the lookup object is never loaded here. An ID of 1 gives
            ' True; 0 or any other ID gives False.
            Return RiskFactorAssignmentTypeID = 1
        End Get
    End Property

    ''' <summary>
    ''' Cached list of RiskFactors
    ''' </summary>
    Public Shared ReadOnly Property RiskFactors As Global.System.Collections.Generic.IList(Of RiskFactor)
        Get
            ' Each read goes to the framework cache rather than to a field on this class.
            Return Cache.RetrieveList(Of RiskFactor)(0)
        End Get
    End Property

End Class
