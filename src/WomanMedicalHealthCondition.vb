' Links a pregnancy to one health condition, serializing both IDs and an optional comment thread
' ID. The pregnancy and condition objects are cached in fields and loaded on first read. The
' pregnancy comes from Cache, and the condition comes from the configured health condition list.
' Both object setters refuse Nothing and write the matching ID. The constructor that takes a
' condition also copies its comment thread ID, and CommentTitle reads the condition's name.
Imports Tormevo.Model.Lookup

<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Partial Public Class WomanMedicalHealthCondition
    Inherits ModelBase


    Private _PregnancyID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property PregnancyID() As Integer
        Get
            Return _PregnancyID
        End Get
        Set(value As Integer)
            _PregnancyID = value
        End Set
    End Property

    Private _HealthConditionID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property HealthConditionID() As Integer
        Get
            Return _HealthConditionID
        End Get
        Set(value As Integer)
            _HealthConditionID = value
        End Set
    End Property

    Private m_Pregnancy As Pregnancy
    Public Property Pregnancy() As Pregnancy
        Get

            ' An ID of 0 means no pregnancy, so Nothing is returned without a Cache lookup.
            If ((Me.m_Pregnancy Is Nothing) _
                AndAlso (Me.PregnancyID <> Nothing)) Then

                Me.m_Pregnancy = Cache.Retrieve(Of Pregnancy)(Me.PregnancyID)

            End If

            Return Me.m_Pregnancy

        End Get
        Set(ByVal value As Pregnancy)

            If (value IsNot Nothing) Then
                ' The pregnancy and its ID are both stored, so the getter returns this pregnancy.
                Me.m_Pregnancy = value
                Me.PregnancyID = value.ID
            Else
                ' Rejecting Nothing means the reference and its ID can only be replaced through
                ' this property, never cleared.
                Throw New ArgumentException()
            End If

        End Set
    End Property

    Private m_HealthCondition As HealthCondition
    Public Property HealthCondition As HealthCondition
        Get

            ' Single throws unless exactly one configured condition has this ID; a 0 ID skips the
            ' lookup.
            If (Me.m_HealthCondition Is Nothing _
                AndAlso Me.HealthConditionID <> Nothing) Then

                Me.m_HealthCondition = Configuration.Current.HealthConditions.Single(Function(_Item) _Item.ID = Me.HealthConditionID)

            End If

            Return Me.m_HealthCondition

        End Get
        Set(ByVal value As HealthCondition)

            If (value IsNot Nothing) Then

                ' The condition and its ID are both stored, so the getter returns this condition.
                Me.m_HealthCondition = value
                Me.HealthConditionID = value.ID

            Else

                ' Nothing is refused here as in the Pregnancy setter.
                Throw New ArgumentException()

            End If

        End Set
    End Property

    Private m_CommentThreadID As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return Me.m_CommentThreadID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' When either side has no value the comparison is not True, so the assignment still
            ' runs; only an equal non-empty value exits early.
            If (Me.m_CommentThreadID = value) Then Exit Property
            Me.m_CommentThreadID = value

        End Set
    End Property

    ''' <summary>
    ''' Reads through the HealthCondition getter, so the condition is loaded from configuration on
    ''' first use.
    ''' </summary>
    Public ReadOnly Property CommentTitle As String
        Get
            Return HealthCondition.Name
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(HealthCondition As HealthCondition)
        ' HealthCondition must not be Nothing. The object, its ID and its comment thread ID are
        ' copied.
        Me.m_HealthCondition = HealthCondition
        Me.HealthConditionID = HealthCondition.ID
        ' Uses the property setter, so an equal existing value is left as is.
        Me.CommentThreadID = HealthCondition.CommentThreadID
    End Sub

End Class
