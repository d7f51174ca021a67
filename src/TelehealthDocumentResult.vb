''' <summary>
''' Holds one telehealth document with its upload date, type, file details, appointment schedule and
''' participant, plus the CanUpload and IsChecked flags. It can turn itself into a
''' TelehealthCommDocument that keeps only identity, creation audit fields inherited from ModelBase,
''' and the document name.
''' </summary>
Public Class TelehealthDocumentResult
    Inherits ModelBase
    ''' <summary>
    ''' Becomes the ID of the converted TelehealthCommDocument, so a zero here carries over
    ''' unchanged.
    ''' </summary>
    Public Property TelehealthDocumentID As Integer
    Public Property UploadDate As DateTime
    Public Property TelehealthDocumentTypeName As String
    Public Property FilePath As String
    Public Property FileExt As String
    Public Property AppointmentType As String
    Public Property ScheduledDate As DateTime
    Public Property ScheduledStartTime As DateTime
    Public Property ScheduledEndTime As DateTime
    Public Property ParticipantName As String
    Public Property Appointment As Appointment
    Public Property CanUpload As Boolean
    Public Property IsChecked As Boolean
    Public Property DocumentContent As Byte()
    Public Property TelehealthDocumentContentID As Integer
    Public Property DocumentName As String

    ''' <summary>
    ''' Copies only creation fields, ID, content ID and name. FamilyID, ClinicID, Description, flags
    ''' and DocumentContent keep their defaults (0, False, Nothing).
    ''' </summary>
    Public Function ToTelehealthCommDocument() As TelehealthCommDocument
        ' The creation fields are read through Me from ModelBase, so whatever they hold when this
        ' is called is copied as is.
        Return New TelehealthCommDocument With {
            .CreatedDate = Me.CreatedDate,
            .CreatedByUser = Me.CreatedByUser,
            .CreatedByAppUser = Me.CreatedByAppUser,
            .CreatedByAppUserID = Me.CreatedByAppUserID,
            .ID = Me.TelehealthDocumentID,
            .TelehealthDocumentContentID = Me.TelehealthDocumentContentID,
            .DocumentName = Me.DocumentName
        }
    End Function
End Class
