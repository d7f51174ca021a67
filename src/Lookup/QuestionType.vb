' Extends LookupBase with an integer QuestionTypeID, stored apart from the inherited ID; nothing
' here keeps the two in step.
Namespace Lookup
    <Serializable()> Public Class QuestionType
        Inherits LookupBase

        Private _QuestionTypeID As Integer
        <Runtime.Serialization.DataMember()>
        Public Property QuestionTypeID() As Integer
            Get
                Return _QuestionTypeID
            End Get
            Set(ByVal value As Integer)
                _QuestionTypeID = value
            End Set
        End Property
    End Class
End Namespace
