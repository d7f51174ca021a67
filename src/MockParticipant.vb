' Holds a serialized mock participant record and builds display names from its name parts. A
' change handler, attached in the collection getter and setter, keeps each EducationalBuy in its
' collection pointing back to it. Shared methods fetch participant lists, save a participant, map
' a WIC ID to a participant ID and read active card details through data services from
' DataServicesFactory. One instance method reads unexpired food instrument use dates by this
' participant's ID. CreateParentGuardian copies the name and birth date into a new
' ParentGuardianCareTaker without touching the data layer.
Imports System.Runtime.Serialization
''' <summary>
''' Only members marked DataMember are serialized, so the computed name properties and
''' EducationalBuys are left out.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class MockParticipant : Inherits ModelBase

       <System.Runtime.Serialization.DataMember()> _
       Public Property FirstName As String

       <System.Runtime.Serialization.DataMember()> _
       Public Property MiddleName As String

       <System.Runtime.Serialization.DataMember()> _
       Public Property LastName As String

       <System.Runtime.Serialization.DataMember()> _
       Public Property Gender As String

       <System.Runtime.Serialization.DataMember()> _
       Public Property DateOfBirth As Date

       <System.Runtime.Serialization.DataMember()> _
       Public Property ClinicID As Integer

       <System.Runtime.Serialization.DataMember()> _
       Public Property FamilyIdentifier As String

       <System.Runtime.Serialization.DataMember()> _
       Public Property IsEducationalBuy As Boolean

#Region "Properties"
	''' <summary>
	''' Builds "Last, First" and appends " Middle." only when a middle name is present. LastName
	''' "Last", FirstName "First" and MiddleName "M" give "Last, First M.", and with no middle name
	''' the result is "Last, First". Empty first or last names still leave the comma in place.
	''' </summary>
	Public ReadOnly Property FullName As String
		Get
			Dim Name As New Text.StringBuilder
			Name.Append(LastName)
               Name.Append(", ")
               Name.Append(FirstName)

			If Not String.IsNullOrEmpty(MiddleName) Then
				Name.Append(" ")
				Name.Append(MiddleName)
				Name.Append(".")
			End If
			Return Name.ToString
		End Get
	End Property

	Public ReadOnly Property FullNameToPrintOnCheck As String
		Get
			' Formatting is delegated to Individual.FormatName, so its result can differ from
			' FullName.
			Return Individual.FormatName(FirstName, MiddleName, LastName)
		End Get
	End Property

	Public ReadOnly Property FirstNameMiddleInitial As String
		Get

			Return Individual.FormatFirstNameAndMiddleInitial(FirstName, MiddleName)
		End Get
	End Property


       ''' <summary>
       ''' EducationalBuys
       ''' </summary>
       ''' <value></value>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Overridable Property EducationalBuys As ICollection(Of EducationalBuy)
           Get
               ' Built on first read with the back-reference handler attached, so the getter never
               ' returns Nothing.
               If Me._EducationalBuys Is Nothing Then
                   Dim newCollection As New FixupCollection(Of EducationalBuy)
                   AddHandler newCollection.CollectionChanged, AddressOf FixupEducationalBuys
                   Me._EducationalBuys = newCollection
               End If
               Return Me._EducationalBuys
           End Get
           Set(ByVal value As ICollection(Of EducationalBuy))
               ' Assigning the same instance does nothing. Otherwise the handler moves to the new
               ' collection, and only a FixupCollection gets one.
               If Not (Me._EducationalBuys Is value) Then
                   Dim existingItem = TryCast(Me._EducationalBuys, FixupCollection(Of EducationalBuy))

                   If existingItem IsNot Nothing Then
                       RemoveHandler existingItem.CollectionChanged, AddressOf FixupEducationalBuys
                   End If

                   Me._EducationalBuys = value
                   existingItem = TryCast(value, FixupCollection(Of EducationalBuy))

                   If existingItem IsNot Nothing Then
                       AddHandler existingItem.CollectionChanged, AddressOf FixupEducationalBuys
                   End If
               End If

           End Set
       End Property
       Private _EducationalBuys As ICollection(Of EducationalBuy)

       ''' <summary>
       ''' FixupEducationalBuys
       ''' </summary>
       ''' <param name="sender"></param>
       ''' <param name="e"></param>
       ''' <remarks></remarks>
       Private Sub FixupEducationalBuys(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)

           ' Declared once and reused by both loops, with each element converted to EducationalBuy
           ' as it is read.
           Dim item As EducationalBuy

           If e.NewItems IsNot Nothing Then

               For Each item In e.NewItems
                   item.MockParticipant = Me
               Next item

           End If

           If e.OldItems IsNot Nothing Then

               For Each item In e.OldItems

                   If item.MockParticipant Is Me Then
                       item.MockParticipant = Nothing
                   End If
               Next item

           End If

       End Sub
#End Region

       ''' <summary>
       ''' Get Mock Participant List for Active Educational Buy
       ''' </summary>
       ''' <returns>List(Of MockParticipant)</returns>
       ''' <remarks></remarks>
       Public Shared Function GetEducationalBuyParticipants() As List(Of MockParticipant)

           Return DataServicesFactory.GetVendorDataservice.GetEducationalBuyParticipants

       End Function

       ''' <summary>
       ''' Get Mock Participant List for Active Compliance Buy
       ''' </summary>
       ''' <returns>List(Of MockParticipant)</returns>
       ''' <remarks></remarks>
       Public Shared Function GetComplianceBuyParticipants() As List(Of MockParticipant)

           ' Returns the vendor data service's participant list for compliance buys unchanged.
           Return DataServicesFactory.GetVendorDataservice.GetComplianceBuyParticipants()

       End Function

       ''' <summary>
       ''' To Save Mock Participant
       ''' </summary>
       ''' <param name="m_MockParticipant">MockParticipant</param>
       ''' <remarks></remarks>
       Public Shared Function InsertOrUpdateMockParticipant(ByVal m_MockParticipant As MockParticipant) As MockParticipant
           ' Returns the instance the data service hands back rather than the argument.
           Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateMockParticipant(m_MockParticipant)
       End Function

       Public Shared Function GetFictionalParticipantByID(ByVal FictionalParticipantID As Integer) As MockParticipant
           Return DataServicesFactory.GetVendorDataservice.GetMockParticipantbyId(FictionalParticipantID)
       End Function

       ''' <summary>
       ''' Shared Function to Get Mock-Participants Active Card Details
       ''' </summary>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function GetMockParticipantsActiveCardDetails(IsEducationBuyValue As Boolean) As List(Of Tuple(Of Integer, Integer, String, Date))
           ' The educational-buy flag is passed straight to the inventory data service, and each
           ' result row comes back as a four-field tuple.
           Return DataServicesFactory.GetInventoryDataservice.GetMockParticipantsActiveCardDetails(IsEducationBuyValue)
       End Function

       ''' <summary>
       ''' Shared Function to Get MockParticipant ID by WIC ID
       ''' </summary>
       ''' <param name="wicID"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function GetIDByWicID(ByVal wicID As String) As Integer
           ' Maps a WIC ID string to a participant ID through the vendor data service.
           Return DataServicesFactory.GetVendorDataservice.GetMockParticipantIDByWicID(wicID)
       End Function

       ''' <summary>
       ''' Get Un Expired Issued Food Instruments Dates
       ''' </summary>
       ''' <returns>List(Of Tuple(Of Date, Date))</returns>
       ''' <remarks></remarks>
       Public Function GetDatesToSpendForUnExpiredIssuedFoodInstruments() As List(Of Tuple(Of Date, Date))
           Dim UnExpiredFoodInstrumentUseDates As List(Of Tuple(Of Date, Date))
           ' Queries by Me.ID. Each tuple holds a pair of dates produced by the vendor data
           ' service.
           UnExpiredFoodInstrumentUseDates = DataServicesFactory.GetVendorDataservice.GetUnExpiredIssuedFoodInstrumentUseDates(Me.ID)
           Return UnExpiredFoodInstrumentUseDates
       End Function

       ''' <summary>
       ''' Make selected Mock-Participant's details to ParentGuardianCareTaker
       ''' </summary>
       ''' <param name="Participant"></param>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Shared Function CreateParentGuardian(ByVal Participant As MockParticipant) As ParentGuardianCareTaker
           ' Copies only the first, middle and last name and the date of birth. Gender, clinic and
           ' family identifier are not carried over, and the result is not saved.
           Dim m_ParentGuardian As ParentGuardianCareTaker
           m_ParentGuardian = New ParentGuardianCareTaker()
           m_ParentGuardian.FirstName = Participant.FirstName
           m_ParentGuardian.MiddleName = Participant.MiddleName
           m_ParentGuardian.LastName = Participant.LastName
           m_ParentGuardian.DateOfBirth = Participant.DateOfBirth

           Return m_ParentGuardian
       End Function

   End Class
