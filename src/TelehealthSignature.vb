''' <summary>
''' Stores signature data as raw bytes for one individual and appointment, typed by
''' ctTelehealthSignatureTypeID and its matching object.
''' </summary>
Public Class TelehealthSignature
    Inherits ModelBase


    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property UploadDate As Date
    Public Property ctTelehealthSignatureTypeID As Integer
    Public Property Signature As Byte()

    Public Overridable Property ctTelehealthSignatureType As ctTelehealthSignatureType

End Class
