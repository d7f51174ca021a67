' Links an appointment type to a telehealth document type. It carries nullable Required, Optional
' and NotApplicable flags and navigation properties to both ends.
Imports System.Data.Entity.ModelConfiguration
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity


'For Telehealth phase4
Public Class ctTeleHealthDocsByAppt
    Inherits ModelBase

    Public Property ctApptTypeID As Integer
    Public Property ctTelehealthDocumentTypeID As Integer
    Public Property Required As Boolean?
    ''' <summary>
    ''' Brackets escape the Optional keyword so it can serve as the property name.
    ''' </summary>
    Public Property [Optional] As Boolean?
    Public Property NotApplicable As Boolean?

    Public Overridable Property ctApptType As ctApptType
    Public Overridable Property ctTelehealthDocumentType As ctTelehealthDocumentType

End Class
