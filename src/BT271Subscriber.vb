''' <summary>
''' Holds one subscriber's identifiers and demographics within a file, and owns that subscriber's EB
''' and exception rows.
''' </summary>
Public Class BT271Subscriber
    ''' <summary>
    ''' Both child collections start empty, so rows can be added straight away.
    ''' </summary>
    Public Sub New()
        Me.BT271EB = New HashSet(Of BT271EB)
        Me.BT271Excp = New HashSet(Of BT271Excp)
    End Sub

    Public Property BT271SubscriberID() As Integer
    ''' <summary>
    ''' Unlike in BT271Excp, this file ID is a plain Integer, so every subscriber carries a file
    ''' key, zero when unset.
    ''' </summary>
    Public Property BT271FileID() As Integer
    Public Property IDCodeQualifier() As String
    Public Property IDCode() As String
    Public Property PatientAcctNum() As String
    Public Property SSN() As String
    Public Property VendorTraceNumber() As String
    Public Property SourceTraceNumber() As String
    ''' <summary>
    ''' DateofBirth and Mod_DateTime are Date?, so either may be absent, unlike the non-nullable
    ''' Mod_DateTime in the other classes.
    ''' </summary>
    Public Property DateofBirth() As Date?
    Public Property Gender() As String
    Public Property Mod_DateTime() As Date?

    Public Overridable Property BT271EB() As ICollection(Of BT271EB)
    Public Overridable Property BT271Excp() As ICollection(Of BT271Excp)
    Public Overridable Property BT271File() As BT271File
End Class
