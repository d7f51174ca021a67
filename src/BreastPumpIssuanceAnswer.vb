''' <summary>
''' Holds one answer recorded on a breast pump issuance contact: the owning contact, the question,
''' the chosen answer option and any free-form text, all serializable through the data contract. The
''' three ID properties and the matching object properties are stored separately, so setting an
''' object here never changes its ID, and the owning contact's save logic works from the IDs.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class BreastPumpIssuanceAnswer
    Inherits ModelBase
    Public Sub New()
        MyBase.New()
    End Sub

    <Runtime.Serialization.DataMember()>
	Public Property BreastPumpIssuanceContactID As Integer

    <Runtime.Serialization.DataMember()>
	Public Property BreastPumpIssuanceQuestionAnswerID As Integer

    <Runtime.Serialization.DataMember()>
	Public Property BreastPumpIssuanceQuestionID As Integer

    ''' <summary>
    ''' The contact's AddBreastPumpIssuanceAnswer assigns this reference; like the other object
    ''' setters here it leaves BreastPumpIssuanceContactID as it was.
    ''' </summary>
    Public Property BreastPumpIssuanceContact As BreastPumpIssuanceContact
        Get
            Return m_BreastPumpIssuanceContact
        End Get
        Set(ByVal value As BreastPumpIssuanceContact)
            m_BreastPumpIssuanceContact = value
        End Set
    End Property

    ''' <summary>
    ''' The data member attribute sits on this field rather than on the property, so the contact is
    ''' serialized under the field's name.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Private m_BreastPumpIssuanceContact As BreastPumpIssuanceContact

    <Runtime.Serialization.DataMember()>
    Public Property BreastPumpIssuanceQuestion As BreastPumpIssuanceQuestion
        Get
            Return m_BreastPumpIssuanceQuestion
        End Get
        Set(ByVal value As BreastPumpIssuanceQuestion)
            m_BreastPumpIssuanceQuestion = value
        End Set
    End Property
    Private m_BreastPumpIssuanceQuestion As BreastPumpIssuanceQuestion

    <Runtime.Serialization.DataMember()>
    Public Property FreeFormAnswerText As String
        Get
            Return m_FreeFormAnswerText
        End Get
        Set(ByVal value As String)
            m_FreeFormAnswerText = value
        End Set
    End Property
    Private m_FreeFormAnswerText As String

    <Runtime.Serialization.DataMember()>
    Public Property BreastPumpIssuanceQuestionAnswer As BreastPumpIssuanceQuestionAnswer
        Get
            Return m_BreastPumpIssuanceQuestionAnswer
        End Get
        Set(ByVal value As BreastPumpIssuanceQuestionAnswer)
            m_BreastPumpIssuanceQuestionAnswer = value
        End Set
    End Property
    Private m_BreastPumpIssuanceQuestionAnswer As BreastPumpIssuanceQuestionAnswer

End Class
