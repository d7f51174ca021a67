''' <summary>
''' Links an uploaded telehealth document to an individual and an appointment, with its type and
''' stored content reachable by ID and by navigation property.
''' </summary>
Public Class TelehealthDocument
    Inherits ModelBase
    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    ''' <summary>
    ''' Nullable, so a document row can exist with no content linked.
    ''' </summary>
    Public Property TelehealthDocumentContentID As Integer?

    Public Property UploadDate As DateTime
    Public Property ctTelehealthDocumentTypeID As Integer
    Public Property DocumentName As String

    Public Overridable Property ctTelehealthDocumentType As ctTelehealthDocumentType

    Public Overridable Property TelehealthDocumentContent As TelehealthDocumentContent
End Class
