''' <summary>
''' Holds one file's header values and owns the collections of its exception and subscriber rows,
''' linking a loaded file to both child sets.
''' </summary>
Public Class BT271File
    ''' <summary>
    ''' Both collections start as empty HashSets, so callers can add children at once without a null
    ''' check, and adding the same object twice keeps only one copy.
    ''' </summary>
    Public Sub New()
        Me.BT271Excp = New HashSet(Of BT271Excp)
        Me.BT271Subscriber = New HashSet(Of BT271Subscriber)
    End Sub

    Public Property BT271FileID() As Integer
    Public Property FileName() As String
    Public Property SourceID() As String
    Public Property ReceiverID() As String
    Public Property InterchangeDttm() As Date
    Public Property ControlNum() As String
    Public Property GroupControlNum() As String
    Public Property SourceOrgName() As String
    Public Property SourceIDCode() As String
    Public Property ReceiverIDCode() As String
    Public Property Mod_DateTime() As Date
    ''' <summary>
    ''' Unlike the Date fields, STSection is nullable, so a file can exist without it.
    ''' </summary>
    Public Property STSection() As System.Nullable(Of Integer)

    Public Overridable Property BT271Excp() As ICollection(Of BT271Excp)
    Public Overridable Property BT271Subscriber() As ICollection(Of BT271Subscriber)
End Class
