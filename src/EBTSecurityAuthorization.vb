' Carries the username, password, token and its issue and timeout times, plus message header
' values (version, type, state agency, MIS and EBT system IDs) used for EBT messaging; it holds
' data only and has no methods.
Imports System.Runtime.Serialization

Public Class EBTSecurityAuthorization
	Inherits ModelBase

	<DataMember()>
	Public Property Token() As String

	<DataMember()>
	Public Property Username() As String

	<DataMember()>
	Public Property Password() As String

	<DataMember()>
	Public Property TokenDateTime() As DateTime

	<DataMember()>
	Public Property TokenTimeoutDateTime() As DateTime

	<DataMember()>
	Public Property MessageVersion() As String

	<DataMember()>
	Public Property WicStateAgencyID() As String

	<DataMember()>
	Public Property WicMisSystemID() As Short

	<DataMember()>
	Public Property WicEbtSystemID() As Short

	<DataMember()>
	Public Property MessageType() As String

End Class
