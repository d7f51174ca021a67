' Holds one X12 message segment's version, order, message name, loop, segment name and text as
' plain properties.
Imports System.Runtime.Serialization

''' <summary>
''' Model for an X12 message segment
''' </summary>
<Serializable()>
Public Class X12MessageSegment
	Inherits ModelBase
#Region " Properties "

	<DataMember()>
	Public Property Version As Integer
	<DataMember()>
	Public Property [Order] As Integer
	<DataMember()>
	Public Property MessageName As String
	''' <summary>
	''' Square brackets let the Visual Basic keyword Loop serve as a property name. [Order] is
	''' escaped the same way.
	''' </summary>
	<DataMember()>
	Public Property [Loop] As String
	<DataMember()>
	Public Property SegmentName As String
	<DataMember()>
	Public Property SegmentText As String

#End Region

End Class
