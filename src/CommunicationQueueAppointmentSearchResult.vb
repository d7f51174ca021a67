' Carries one appointment-related queue entry as returned by a search, adding scheduling, contact,
' appointment and caretaker details to the inherited queue data. Assigning IndividualID or
' MailingAddressID loads the matching Individual or Address through Family right away, so every
' assignment costs a lookup. Template selection follows ctPreferredMethodOfContactID.
Imports System.ComponentModel.DataAnnotations
Imports Tormevo.Common.Configuration

Public Class CommunicationQueueAppointmentSearchResult
    Inherits CommunicationQueue

    ''' <summary>
    ''' Backing fields for the two IDs whose setters also fill the related objects.
    ''' </summary>
    Private m_IndividualID As Integer?
    Private m_MailingAddressID As Integer?

    Public Property CommunicationQueueID As Integer


    Public Property ScheduledDate As Date


    Public Property ScheduledStartTime As TimeSpan


    Public Property ScheduledEndTime As TimeSpan


    Public Property PrimaryTelephoneID As Integer?


    Public Property PrimaryTelephoneNumber As String


    Public Property AutoDialTelephoneNumber As String


    Public Property MasterCalendarSlotID As Integer?


    Public Property AppointmentTypeID As Integer?


    Public Property AppointmentTypeName As String


    Public Property ctPreferredMethodOfContactID As Integer


    Public Property ClinicAlternateId As String


    Public Property CommunicationFunctionalAreaID As Integer


    Public Property CommunicationFunctionalAreaName As String


    Public Property ctAppointmentStatusID As Integer?


    Public Property ctNutritionEducationStatusID As Integer?

    Public Property MailingAddress As Address

    Public Property Individual As Individual

    Public Property WicID As String


    Public Property LastModifiedByUserName As String

    Public Property CareTakerFirstName As String

    Public Property CareTakerLastName As String


    Public Overrides Property IndividualID As Integer?
        Get
            Return m_IndividualID
        End Get
        Set(ByVal value As Integer?)
            m_IndividualID = value
            ' Assigning Nothing stores Nothing but leaves any Individual loaded earlier in place,
            ' so Individual and IndividualID can disagree after a reset.
            If m_IndividualID.HasValue Then
                Me.Individual = Family.GetIndividual(m_IndividualID.Value)
            End If
        End Set
    End Property

    Public Property MailingAddressID() As Integer?
        Get
            Return m_MailingAddressID
        End Get
        Set(ByVal value As Integer?)
            m_MailingAddressID = value
            ' Works the same way as IndividualID: assigning a null ID keeps the previous
            ' MailingAddress.
            If m_MailingAddressID.HasValue Then
                Me.MailingAddress = Family.GetAddress(m_MailingAddressID.Value)
            End If
        End Set
    End Property


    Public Property LanguageSpoken As String

    ''' <summary>
    ''' Delegates to the overload that takes a contact-method ID, so the template chosen for this
    ''' result depends on ctPreferredMethodOfContactID.
    ''' </summary>
    Public Overrides Function GetCommunicationTemplate() As CommunicationTemplate
        Return Me.GetCommunicationTemplate(ctPreferredMethodOfContactID)
    End Function
End Class
