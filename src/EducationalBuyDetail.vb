''' <summary>
''' Holds one serializable detail record under a parent EducationalBuy, with scalar fields exposed
''' as data members and a navigation reference to the parent. The navigation setter and
''' EducationalBuyID keep each other consistent: assigning a parent moves this detail into that
''' parent's EducationalBuyDetails collection and copies the parent's ID, while setting an ID that
''' differs from the attached parent's ID drops the reference. The EducationalBuy reference carries
''' no DataMember attribute, so across a data contract the link survives only as EducationalBuyID.
''' </summary>
<System.Runtime.Serialization.DataContractAttribute()>
Public Class EducationalBuyDetail
  Inherits ModelBase
#Region "Primitive Properties"

  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Overridable Property FISerialNumber() As Decimal
    Get
      Return _FISerialNumber
    End Get
    Set(ByVal value As Decimal)
      _FISerialNumber = value
    End Set
  End Property
  Private _FISerialNumber As Decimal
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Overridable Property ManualTemplateID() As Integer
    Get
      Return _ManualTemplateID
    End Get
    Set(ByVal value As Integer)
      _ManualTemplateID = value
    End Set
  End Property
  Private _ManualTemplateID As Integer

  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Overridable Property EducationalBuyID() As Integer
    Get
      Return _EducationalBuyID
    End Get
    Set(ByVal value As Integer)
      ' Setting the same value again does nothing, so the parent reference is never touched.
      If Not Object.Equals(_EducationalBuyID, value) Then
        ' A mismatched ID detaches the loaded parent. For example, with a parent whose ID is 5,
        ' setting 7 clears EducationalBuy, and its setter removes this detail from that parent's
        ' collection before 7 is stored.
        If Me.EducationalBuy IsNot Nothing AndAlso Not Object.Equals(Me.EducationalBuy.ID, value) Then
          Me.EducationalBuy = Nothing
        End If
        _EducationalBuyID = value
      End If
    End Set
  End Property
  Private _EducationalBuyID As Integer

  ''' <summary>
  ''' Nothing here means no date is recorded. The same holds for the other nullable fields below.
  ''' </summary>
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Property FirstUseDate() As Nullable(Of Date)
    Get
      Return _FirstUseDate
    End Get
    Set(ByVal value As Nullable(Of Date))
      _FirstUseDate = value
    End Set
  End Property
  Private _FirstUseDate As Nullable(Of Date)
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Property LastUseDate() As Nullable(Of Date)
    Get
      Return _LastUseDate
    End Get
    Set(ByVal value As Nullable(Of Date))
      _LastUseDate = value
    End Set
  End Property
  Private _LastUseDate As Nullable(Of Date)
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Property ctEBTErrorCodeID() As Nullable(Of Integer)
    Get
      Return _ctEBTErrorCodeID
    End Get
    Set(ByVal value As Nullable(Of Integer))
      _ctEBTErrorCodeID = value
    End Set
  End Property
  Private _ctEBTErrorCodeID As Nullable(Of Integer)
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Property IsSuccessfullyCommunicated() As Nullable(Of Boolean)
    Get
      Return _IsSuccessfullyCommunicated
    End Get
    Set(ByVal value As Nullable(Of Boolean))
      _IsSuccessfullyCommunicated = value
    End Set
  End Property
  Private _IsSuccessfullyCommunicated As Nullable(Of Boolean)
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Property ErrorDateTime() As Nullable(Of Date)
    Get
      Return _ErrorDateTime
    End Get
    Set(ByVal value As Nullable(Of Date))
      _ErrorDateTime = value
    End Set
  End Property
  Private _ErrorDateTime As Nullable(Of Date)
  <System.Runtime.Serialization.DataMemberAttribute()>
  Public Property SuccessfulDateTime() As Nullable(Of Date)
    Get
      Return _SuccessfulDateTime
    End Get
    Set(ByVal value As Nullable(Of Date))
      _SuccessfulDateTime = value
    End Set
  End Property
  Private _SuccessfulDateTime As Nullable(Of Date)
#End Region
#Region "Navigation Properties"


  Public Overridable Property EducationalBuy As EducationalBuy
    Get
      Return _EducationalBuy
    End Get
    Set
      ' The comparison is by reference, so reassigning the same instance skips the fixup entirely.
      If Not Object.ReferenceEquals(_EducationalBuy, value) Then
        Dim previousValue = _EducationalBuy
        _EducationalBuy = value
        FixupEducationalBuy(previousValue)
      End If
    End Set
  End Property
  Private _EducationalBuy As EducationalBuy

#End Region
#Region "Association Fixup"

  Private Sub FixupEducationalBuy(ByVal previousValue As EducationalBuy)
    ' Unlinks from the previous parent first, so the detail never sits in two parents'
    ' collections.
    If previousValue IsNot Nothing AndAlso previousValue.EducationalBuyDetails.Contains(Me) Then
      previousValue.EducationalBuyDetails.Remove(Me)
    End If

    If Me.EducationalBuy IsNot Nothing Then
      ' The Contains guard stops a duplicate entry when the parent's collection already holds this
      ' detail.
      If Not Me.EducationalBuy.EducationalBuyDetails.Contains(Me) Then
        Me.EducationalBuy.EducationalBuyDetails.Add(Me)
      End If
      ' This copies the parent's ID. For example, with a parent ID of 9 and a current ID of 0, the
      ' ID setter stores 9. Its mismatch check then sees equal IDs and keeps the reference just
      ' assigned.
      If Not Object.Equals(EducationalBuyID, Me.EducationalBuy.ID) Then
        EducationalBuyID = Me.EducationalBuy.ID
      End If
    End If
  End Sub

#End Region
End Class
