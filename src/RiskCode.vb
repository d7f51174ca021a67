' Holds one risk code as a serializable data contract, with a display form built from Code and
' SubCode and a risk type looked up lazily from the configured types by RiskTypeID. The RiskTypeID
' setter and the RiskType getter and setter share the m_RiskType field: setting the ID clears the
' held type so the getter loads it again. The shared members hand their work to Cache or to the
' certification data service. The care-plan helper shows the display code, except for the codes it
' lists, which show their short description.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization

<Serializable> _
<DataContract()> _
Partial Public Class RiskCode
    Inherits ModelBase

#Region "Fields"

    Private _RiskTypeID As Integer
    <DataMember()> _
    Public Property RiskTypeID() As Integer
        Get
            Return _RiskTypeID
        End Get
        Set(ByVal value As Integer)
            _RiskTypeID = value
            ' Clearing the held type makes the next RiskType read look it up again for the new ID.
            ' Without this, a changed ID would keep returning the old type.
            m_RiskType = Nothing
        End Set
    End Property

    Public ReadOnly Property DisplayRiskCode() As String
        Get
            ' A SubCode of "0" counts as no subcode. For example, Code "401" with SubCode "0" or
            ' empty gives "401", and with SubCode "2" gives "401.2".
            If String.IsNullOrEmpty(Me.SubCode) OrElse Me.SubCode = "0" Then
                Return Me.Code
            End If
            Return String.Concat(Me.Code, ".", Me.SubCode)
        End Get
    End Property

    <DataMember()> _
    Public Property Code() As String
        Get
            Return m_Code
        End Get
        Set(ByVal value As String)
            m_Code = value
        End Set
    End Property
    Private m_Code As String


    <DataMember()> _
    Public Property SubCode() As String
        Get
            Return m_SubCode
        End Get
        Set(ByVal value As String)
            m_SubCode = value
        End Set
    End Property
    Private m_SubCode As String

    <DataMember()> _
    Public Property InternalSubCode() As String
        Get
            Return m_InternalSubCode
        End Get
        Set(ByVal value As String)
            m_InternalSubCode = value
        End Set
    End Property
    Private m_InternalSubCode As String


    Public Property RiskType() As Lookup.RiskType
        Get
            ' A zero RiskTypeID means no type, and this returns Nothing. The lookup runs once per ID
            ' and the result is kept. Single throws unless exactly one configured type has the ID.
            If m_RiskType Is Nothing AndAlso Me.RiskTypeID <> 0 Then
                m_RiskType = Configuration.Current.RiskTypes.Where(Function(_Item) _Item.ID = Me.RiskTypeID).Single
            End If
            Return m_RiskType
        End Get
        Set(ByVal value As Lookup.RiskType)
            If value IsNot Nothing Then
                ' Assigning through RiskTypeID clears m_RiskType, so the object passed in is not
                ' kept. The next read loads the configured type with that ID instead.
                Me.RiskTypeID = value.ID
            Else
                ' The type cannot be cleared through this property, because Nothing throws here.
                ' Setting RiskTypeID to 0 is the only way to leave a code without a type.
                Throw New ArgumentException()
            End If
        End Set
    End Property
    Private m_RiskType As Lookup.RiskType


    <DataMember()> _
    Public Property ShortDescription() As String
        Get
            Return m_ShortDescription
        End Get
        Set(ByVal value As String)
            m_ShortDescription = value
        End Set
    End Property
    Private m_ShortDescription As String


    <DataMember()> _
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property
    Private m_Description As String


    <DataMember()> _
    Public Property IsHighRisk() As Boolean
        Get
            Return m_IsHighRisk
        End Get
        Set(ByVal value As Boolean)
            m_IsHighRisk = value
        End Set
    End Property
    Private m_IsHighRisk As Boolean


    <DataMember()> _
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            m_IsActive = value
        End Set
    End Property
    Private m_IsActive As Boolean


    <DataMember()> _
    Public Property IsImplementedInSystem() As Boolean
        Get
            Return m_IsImplementedInSystem
        End Get
        Set(ByVal value As Boolean)
            m_IsImplementedInSystem = value
        End Set
    End Property
    Private m_IsImplementedInSystem As Boolean


#End Region

#Region "Exposed Methods/Properties"

    ''' <summary>
    ''' Gets the cached risk codes - Read Only.
    ''' </summary>
    Public Shared ReadOnly Property RiskCodes() As IList(Of RiskCode)
        Get
            ' Each read goes to Cache.RetrieveList, and this class keeps no copy of the list.
            Return Cache.RetrieveList(Of RiskCode)(0)
        End Get
    End Property

    ''' <summary>
    ''' Gets all the Risk Factor assignment types.
    ''' </summary>
    Public Shared Function GetRiskFactorAssignmentTypes() As List(Of Lookup.RiskFactorAssignmentType)
        Return DataServicesFactory.GetCertificationDataService().GetRiskFactorAssignmentTypes()
    End Function

    ''' <summary>
    ''' Function to update Risk Code and Risk Assignment Type.
    ''' </summary>
    Public Shared Function UpdateRiskCodeAndRiskAssignmentType(ByVal RiskCodeID As Integer, ByVal IsHighRisk As Boolean, ByVal IsActive As Boolean, ByVal TypeID As Integer) As Boolean
        ' The Boolean result comes straight from the data service, and this class updates none of
        ' its own state.
        Return DataServicesFactory.GetCertificationDataService().UpdateRiskCodeAndRiskAssignmentType(RiskCodeID, IsHighRisk, IsActive, TypeID)
    End Function

    Public Shared Function GetCodeInfoForCarePlan(ByVal RiskCode As RiskCode) As String
        ' The check below compares the full display string. So "135" matches only when SubCode is
        ' empty or "0", and a code shown as "135.1" keeps its code text. A Nothing argument throws
        ' here on member access.
        Dim CodeInfo As String = RiskCode.DisplayRiskCode
        Dim MiscRiskcodeList As New List(Of String)(New String() {"135"})
        If MiscRiskcodeList.Contains(CodeInfo) Then CodeInfo = RiskCode.ShortDescription
        Return CodeInfo
    End Function

#End Region

End Class
