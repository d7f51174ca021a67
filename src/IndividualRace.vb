' Links an individual to a race by ID, loading the matching Lookup.Race from
' Configuration.Current.Races on first read and caching it. Setting a race also writes its ID
' back.
Imports System.Runtime.Serialization

<DataContract()>
Public Class IndividualRace
	Inherits ModelBase

#Region " Properites "

	<DataMember()>
	Public Property IndividualID As Integer

	<DataMember()>
	Public Property RaceID As Integer

#End Region

#Region " Related Objects "

	Public Property Race As Lookup.Race
		Get
			If Me.RaceID <> 0 AndAlso Me.m_Race Is Nothing Then
				' Single throws unless exactly one configured race has this ID.
				Me.m_Race = Configuration.Current.Races.Where(Function(x) x.ID = Me.RaceID).Single
			End If

			Return Me.m_Race
		End Get
		Set
			Me.m_Race = Value

			If Me.m_Race IsNot Nothing Then
				Me.RaceID = Me.m_Race.ID
			End If
		End Set
	End Property
	Private m_Race As Lookup.Race

#End Region

End Class
