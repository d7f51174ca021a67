Imports System.Runtime.Serialization
Imports Tormevo.Utilities.Interfaces

''' <summary>
''' An audit log for the values of a family's issuance frequency
''' </summary>
''' <remarks>Used to show the frequency value for the family that was in effect on a certain date</remarks>
Public Class IssuanceFrequencyLog
    Inherits ModelBase

#Region "Properties"
    ''' <summary>
    ''' Gets or sets the family
    ''' </summary>
    ''' <value>The ID of the family</value>
    <DataMember()>
    Public Property FamilyID As Integer

    ''' <summary>
    ''' Gets or Sets the issuance frequency value for the family
    ''' </summary>
    ''' <value>The issuance frequency value.</value>
    <DataMember()>
    Public Property IssuanceFrequency As Integer

    ''' <summary>
    ''' Gets or Sets the date the change occured
    ''' </summary>
    ''' <value>The effective date of the change</value>
    ''' <remarks>A change is considered effective on the calendar day when the change was requested.  </remarks>
    <DataMember()>
    Public Property ChangedDate As Date

#End Region

End Class
