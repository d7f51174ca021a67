''' <summary>
''' Represents one document exchanged with a family through the telehealth portal, with its
''' direction, clinic, importance, deletion and first-open tracking. Save inserts it and Update
''' rewrites it, each by passing the whole object to TelehealthPortalData and returning that call's
''' Boolean.
''' </summary>
Public Class TelehealthCommDocument
    Inherits ModelBase
    Public Property FamilyID As Integer
    Public Property Description As String
    Public Property DocumentName As String
    Public Property TelehealthDocumentContentID As Integer
    Public Property FromClient As Boolean 'if FROM the client or TO the client
    Public Property ClinicID As Integer
    Public Property IsImportant As Boolean
    Public Property IsDeleted As Boolean
    Public Property DeletedDate As DateTime?
    Public Property FirstOpenedDate As DateTime? 'on report, first time the record was open
    Public Property Comments As String
    'Additional varibles 
    Public Property IsNew As Boolean
    Public Property CreatedByName As String
    Public Property SentToName As String
    Public Property LastUpdateByName As String
    ''' <summary>
    ''' Raw file bytes carried on the record alongside TelehealthDocumentContentID.
    ''' </summary>
    Public Property DocumentContent As Byte()
    Public Property ImportantImage As String
    ''' <summary>
    ''' Deletion and first opening are each tracked by a client-user ID and a Tormevo-user ID, which
    ''' stay Nothing until set.
    ''' </summary>
    Public Property DeletedByClientUserID As Integer?
    Public Property DeletedByTormevoUserID As Integer?
    Public Property FirstOpenedByClientUserID As Integer?
    Public Property FirstOpenedByTormevoUserID As Integer?
    Public Property IsGroupDocument As Boolean

    Sub blo()


    End Sub

    Public Function Update() As Boolean
        Return TelehealthPortalData.UpdateTelehealthFamilyCommDocument(Me)
    End Function
    Public Function Save() As Boolean
        Return TelehealthPortalData.InsertTelehealthFamilyCommDocument(Me)
    End Function


End Class
