' Three small serializable models, AppointmentStatus, AppointmentMadeType and PendingListStatus,
' each inherit ModelBase and hold only a Name and a DisplayOrder through plain field-backed
' properties with no checks. The three classes have the same shape but share no code beyond
' ModelBase.
Imports System.Runtime.Serialization

<Serializable()> Partial Public Class AppointmentStatus
   Inherits ModelBase

   Private _Name As String
   <DataMember()>
   Public Property Name As String
      Get
         Return _Name
      End Get
      Set(ByVal value As String)
         _Name = value
      End Set
   End Property

   ''' <summary>
   ''' Any integer is accepted here, including duplicates, zero and negatives, and nothing in these
   ''' classes sorts by it.
   ''' </summary>
   Private _DisplayOrder As Integer
   <DataMember()>
   Public Property DisplayOrder As Integer
      Get
         Return _DisplayOrder
      End Get
      Set(ByVal value As Integer)
         _DisplayOrder = value
      End Set
   End Property

End Class

<Serializable()> Partial Public Class AppointmentMadeType
   Inherits ModelBase

   Private _Name As String
   <DataMember()>
   Public Property Name As String
      Get
         Return _Name
      End Get
      Set(ByVal value As String)
         _Name = value
      End Set
   End Property

   ''' <summary>
   ''' This class is separate from AppointmentStatus, so an edit to one of the three classes is not
   ''' carried over to the others.
   ''' </summary>
   Private _DisplayOrder As Integer
   <DataMember()>
   Public Property DisplayOrder As Integer
      Get
         Return _DisplayOrder
      End Get
      Set(ByVal value As Integer)
         _DisplayOrder = value
      End Set
   End Property

End Class

<Serializable()> Partial Public Class PendingListStatus
   Inherits ModelBase

   Private _Name As String
   <DataMember()>
   Public Property Name As String
      Get
         Return _Name
      End Get
      Set(ByVal value As String)
         _Name = value
      End Set
   End Property

   Private _DisplayOrder As Integer
   <DataMember()>
   Public Property DisplayOrder As Integer
      Get
         Return _DisplayOrder
      End Get
      Set(ByVal value As Integer)
         _DisplayOrder = value
      End Set
   End Property

End Class
