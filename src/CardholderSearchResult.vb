''' <summary>
''' Holds one cardholder row returned by a search as plain fields, and turns the numeric holder
''' type, status type and status reason IDs into display text. Each read-only text property reads
''' its ID field and calls the matching lookup function only when that ID is above zero. Any ID the
''' lookup does not match yields Nothing.
''' </summary>
Public Class CardholderSearchResult

  ''' <summary>
  ''' Exposed through the ReturnCode property rather than a property of its own name.
  ''' </summary>
  Private m_FunctionreturnCode As String
  Private m_cardNumber As String
  Private m_CardHolderTypeID As Integer
  Private m_CardHoldername As String
  Private m_CardStatusdate As Date
  Private m_CardStatusTypeID As Integer
  Private m_CardStatusReasonID As Integer
  Private m_HouseholdID As String

  Public Property CardHolderTypeID() As Integer
    Get
      Return m_CardHolderTypeID
    End Get
    Set(ByVal value As Integer)
      m_CardHolderTypeID = value
    End Set
  End Property

  Public Property CardStatusTypeID() As Integer
    Get
      Return m_CardStatusTypeID
    End Get
    Set(ByVal value As Integer)
      m_CardStatusTypeID = value
    End Set
  End Property

  Public Property CardStatusReasonID() As Integer
    Get
      Return m_CardStatusReasonID
    End Get
    Set(ByVal value As Integer)
      m_CardStatusReasonID = value
    End Set
  End Property

  Public Property ReturnCode() As String
    Get
      Return m_FunctionreturnCode
    End Get
    Set(ByVal value As String)
      m_FunctionreturnCode = value
    End Set
  End Property
  Public Property CardHoldername() As String
    Get
      Return m_CardHoldername
    End Get
    Set(ByVal value As String)
      m_CardHoldername = value
    End Set
  End Property
  Public Property CardNumber() As String
    Get
      Return m_cardNumber
    End Get
    Set(ByVal value As String)
      m_cardNumber = value
    End Set
  End Property

  ''' <summary>
  ''' Computed on every read from m_CardHolderTypeID. A new instance holds 0 there, so this returns
  ''' Nothing until CardHolderTypeID is set to 1 or 2.
  ''' </summary>
  Public ReadOnly Property CardHolderType() As String
    Get
      Return If((m_CardHolderTypeID > 0), GetCardHolderType(m_CardHolderTypeID), Nothing)
    End Get
  End Property

  Public Property Cardstatusdate() As Date
    Get
      Return m_CardStatusdate
    End Get
    Set(ByVal value As Date)
      m_CardStatusdate = value
    End Set
  End Property

  Public ReadOnly Property CardStatusType() As String
    Get
      Return If((m_CardStatusTypeID > 0), GetCardStatusType(m_CardStatusTypeID), Nothing)
    End Get
  End Property

  Public ReadOnly Property CardStatusReason() As String
    Get
      ' Example: ID 3 passes the greater-than-zero check and maps to "Replaced". ID 5 also passes
      ' the check, but it falls to the Else branch and returns Nothing.
      Return If((m_CardStatusReasonID > 0), GetCardStatusReasonType(m_CardStatusReasonID), Nothing)
    End Get
  End Property

  Public Property HouseholdID() As String
    Get
      Return m_HouseholdID
    End Get
    Set(ByVal value As String)
      m_HouseholdID = value
    End Set
  End Property

  ''' <summary>
  ''' The lookups are public and can be called directly. Their Else branches already return Nothing
  ''' for 0 or negative IDs, so the guards in the properties only skip the call.
  ''' </summary>
  Function GetCardHolderType(ByVal ID As Integer) As String
    If ID = 1 Then
      Return "Primary Card Holder"
    ElseIf ID = 2 Then
      Return "Secondary Card Holder"
    Else
      Return Nothing
    End If
  End Function
  Function GetCardStatusType(ByVal ID As Integer) As String
    If ID = 1 Then
      Return "Active"
    ElseIf ID = 2 Then
      Return "InActive"
    Else
      Return Nothing
    End If
  End Function
  Function GetCardStatusReasonType(ByVal ID As Integer) As String
    If ID = 1 Then
      Return "Lost"
    ElseIf ID = 2 Then
      Return "Stolen"
    ElseIf ID = 3 Then
      Return "Replaced"
    ElseIf ID = 4 Then
      Return "Damaged"
    Else
      Return Nothing
    End If
  End Function

End Class
