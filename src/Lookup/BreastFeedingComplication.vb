' Extends LookupBase with an AppliesToWoman flag and overrides ToString to return the inherited
' Name.
Imports Tormevo.Framework.Classes.DataClasses

Namespace Lookup
    <Serializable()> Public Class BreastFeedingComplication
        Inherits LookupBase

        Private _AppliesToWoman As Boolean
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property AppliesToWoman() As Boolean
            Get
                Return _AppliesToWoman
            End Get
            Set(ByVal value As Boolean)
                _AppliesToWoman = value
            End Set
        End Property
        ''' <summary>
        ''' Any display that calls ToString shows the Name; when Name is Nothing, so is the result.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name

        End Function
    End Class
End Namespace
