''' <summary>
''' Links one breastfeeding contact to one complication by ID, with a back-reference to the contact
''' that is not serialized. Complication resolves BreastFeedingComplicationID lazily from
''' Configuration.Current and caches it, and both its setter and the lookup constructor write the ID
''' back, so only the ID needs to be serialized.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class BreastFeedingContactComplication
    Inherits ModelBase

    <System.Runtime.Serialization.DataMember()>
    Property BreastFeedingComplicationID As Integer?
    <System.Runtime.Serialization.DataMember()>
    Property BreastFeedingContactID As Integer?

    Property BreastFeedingContact As BreastFeedingContact
        Get
            Return m_BreastFeedingContact
        End Get
        Set(value As BreastFeedingContact)
            m_BreastFeedingContact = value
        End Set
    End Property
    Private m_BreastFeedingContact As BreastFeedingContact

    ''' <summary>
    ''' Any nonzero ID, negative included, triggers the lookup; Single throws if the configured list
    ''' lacks the ID or holds it twice. A cached value is kept even if the ID changes later.
    ''' </summary>
    Property Complication As Lookup.BreastFeedingComplication
        Get
            If BreastFeedingComplicationID IsNot Nothing AndAlso BreastFeedingComplicationID.Value <> 0 AndAlso
                m_Complication Is Nothing Then
                m_Complication = (From x In Configuration.Current.BreastFeedingComplications
                                        Where x.ID = BreastFeedingComplicationID.Value).Single
            End If
            Return m_Complication
        End Get
        Set(value As Lookup.BreastFeedingComplication)
            m_Complication = value
            Me.BreastFeedingComplicationID = If(m_Complication Is Nothing, CType(Nothing, Integer?), m_Complication.ID)
        End Set
    End Property
    Private m_Complication As Lookup.BreastFeedingComplication

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal complication As Lookup.BreastFeedingComplication)
        ' Like the property setter, this also sets BreastFeedingComplicationID, so the
        ' complication survives serialization.
        Me.Complication = complication
    End Sub

End Class
