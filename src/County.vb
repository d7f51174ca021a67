' Represents a county with its FIPS code, name, state and zip codes, and can be cloned. Shared
' methods fetch counties and translate between county IDs and FIPS codes through the common data
' service. AllCounties reads a cached list instead.
Imports System.Runtime.Serialization

<DataContract> _
Public Class County
  Inherits ModelBase
  Implements ICloneable

  Private _FIPSCode As String
  Private _CountyName As String
  Private _State As String
  Private _ZipCodes As IList(Of ZipCode)

  Public Sub New()

  End Sub

#Region " Properties "

  Public Shared ReadOnly Property AllCounties() As List(Of County)
    Get
      ' Reads from Cache rather than the data service, so it reflects whatever list the cache
      ' holds at call time.
      Return Cache.RetrieveList(Of County)(0)
    End Get
  End Property

  <DataMember()> Public Overridable Property FIPSCode() As String
    Get
      Return _FIPSCode
    End Get
    Set(ByVal value As String)
      _FIPSCode = value
    End Set
  End Property

  <DataMember()> Public Overridable Property CountyName() As String
    Get
      Return _CountyName
    End Get
    Set(ByVal value As String)
      _CountyName = value
    End Set
  End Property

  <DataMember()> Public Overridable Property State() As String
    Get
      Return _State
    End Get
    Set(ByVal value As String)
      _State = value
    End Set
  End Property

#End Region

#Region " Methods "

  Public Function Clone() As Object Implements System.ICloneable.Clone
    ' Copies only FIPSCode, CountyName and State; ZipCodes and members inherited from ModelBase
    ' keep their defaults in the copy. The Nothing checks only skip assignments that would leave
    ' the same default anyway.
    Dim c As New County
    If Me.FIPSCode IsNot Nothing Then c.FIPSCode = Me.FIPSCode
    If Me.CountyName IsNot Nothing Then c.CountyName = Me.CountyName
    If Me.State IsNot Nothing Then c.State = Me.State
    Return c
  End Function

  Public Shared Function GetAllCounties() As IList(Of County)
    Return DataServicesFactory.GetCommonDataservice().GetAllCounties()
  End Function
  Public Shared Function GetAllCounties(StateID As Integer) As IList(Of County)
    ' Wraps the single state ID in a one-item list so it goes through the same filtered query as
    ' the list overload; for example, state 5 becomes the list {5}.
    Dim StateIDNew As New List(Of Integer)
    StateIDNew.Add(StateID)
    Return GetAllCounties(StateIDNew)

  End Function
  Public Shared Function GetAllCounties(ByVal InStateIDs As List(Of Integer)) As IList(Of County)
    Return DataServicesFactory.GetCommonDataservice().GetAllCountiesFilterByStateID(InStateIDs)
  End Function

  Public Shared Function GetByFipsCode(ByVal fipsCode As String) As County
    Return DataServicesFactory.GetCommonDataservice.GetCountyByFipsCode(fipsCode)
  End Function

  Public Shared Function GetFipsCodesByIDs(ByVal countyIDs As List(Of Int32)) As Dictionary(Of Integer, String)
    ' Returns a dictionary keyed by county ID with FIPS codes as values. GetIDsByFipsCodes below
    ' gives the reverse mapping.
    Return DataServicesFactory.GetCommonDataservice.GetFipsCodesByCountyIDs(countyIDs)
  End Function

  Public Shared Function GetIDsByFipsCodes(ByVal fipsCodes As List(Of String)) As Dictionary(Of String, Integer)
    Return DataServicesFactory.GetCommonDataservice.GetCountyIDsByFipsCodes(fipsCodes)
  End Function


#End Region

#Region " Associations "

  <DataMember()> Public Overridable Property ZipCodes() As IList(Of ZipCode)
    Get
      Return _ZipCodes
    End Get
    Set(ByVal value As IList(Of ZipCode))
      _ZipCodes = value
    End Set
  End Property


#End Region

End Class
