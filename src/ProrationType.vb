' Names a kind of proration, holds its list of ProrationRule objects and saves itself through the
' food data service.
#Region "Using"

Imports System.Runtime.Serialization

#End Region

<Serializable()> _
<DataContract()>
Public Class ProrationType
    Inherits ModelBase

#Region "Constructors"

    Public Sub New()

    End Sub

#End Region

#Region "Public Properties"

    <DataMember()> _
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(Value As String)
            m_Description = Value
        End Set
    End Property
    Private m_Description As String

    ''' <summary>
    ''' Not a data member, so the data contract serializer leaves the rules out, which keeps a
    ''' rule's serialized ProrationType from looping back to its rules.
    ''' </summary>
    Public Property ProrationRules() As List(Of ProrationRule)
        Get
            Return Me.m_ProrationRules
        End Get
        Set(value As List(Of ProrationRule))
            Me.m_ProrationRules = value
        End Set
    End Property
    Private m_ProrationRules As List(Of ProrationRule)

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Writes the returned ID onto this instance and returns the same instance, not a fresh copy.
    ''' </summary>
    Public Function SaveProrationType() As ProrationType
        Me.ID = DataServicesFactory.GetFoodDataService().AddOrUpdateProrationType(Me)

        Return Me

    End Function

#End Region

End Class
