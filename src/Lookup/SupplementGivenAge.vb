' Extends LookupBase with an infant age range in days and a separate age in weeks. Only the weeks
' property carries a DataMember attribute; the two day bounds do not.
Namespace Lookup
    <Serializable()> Public Class SupplementGivenAge
        Inherits LookupBase
        ''' <summary>
        ''' The day bounds are not checked against each other, and both default to zero.
        ''' </summary>
        Private _InfantAgeInDaysLowValue As Integer
        Public Property InfantAgeInDaysLowValue() As Integer
            Get
                Return _InfantAgeInDaysLowValue
            End Get
            Set(ByVal value As Integer)
                _InfantAgeInDaysLowValue = value
            End Set
        End Property

        Private _InfantAgeInDaysHighValue As Integer
        Public Property InfantAgeInDaysHighValue() As Integer
            Get
                Return _InfantAgeInDaysHighValue
            End Get
            Set(ByVal value As Integer)
                _InfantAgeInDaysHighValue = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing converts between days and weeks, so setting one leaves the other unchanged.
        ''' </summary>
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property SupplementGivenAgeInWeeks() As Integer
            Get
                Return m_SupplementGivenAgeInWeeks
            End Get
            Set(ByVal value As Integer)
                m_SupplementGivenAgeInWeeks = value
            End Set
        End Property
        Private m_SupplementGivenAgeInWeeks As Integer
    End Class
End Namespace
