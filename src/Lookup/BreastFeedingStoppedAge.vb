' Extends LookupBase with an infant age range in days, given as low and high bounds, and a
' separate age in weeks, all three marked as data members.
Namespace Lookup
    <Serializable()> Public Class BreastFeedingStoppedAge
        Inherits LookupBase
        ''' <summary>
        ''' The low and high bounds are not checked against each other; both default to zero.
        ''' </summary>
        Private _InfantAgeInDaysLowValue As Integer
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property InfantAgeInDaysLowValue() As Integer
            Get
                Return _InfantAgeInDaysLowValue
            End Get
            Set(ByVal value As Integer)
                _InfantAgeInDaysLowValue = value
            End Set
        End Property

        Private _InfantAgeInDaysHighValue As Integer
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property InfantAgeInDaysHighValue() As Integer
            Get
                Return _InfantAgeInDaysHighValue
            End Get
            Set(ByVal value As Integer)
                _InfantAgeInDaysHighValue = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored apart from the day bounds: setting the day range to 14 and 20 leaves this value
        ''' unchanged, as nothing converts between them.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property BreastFeedingStoppedAgeInWeeks() As Integer
            Get
                Return m_BreastFeedingStoppedAgeInWeeks
            End Get
            Set(ByVal value As Integer)
                m_BreastFeedingStoppedAgeInWeeks = value
            End Set
        End Property
        Private m_BreastFeedingStoppedAgeInWeeks As Integer

    End Class
End Namespace
