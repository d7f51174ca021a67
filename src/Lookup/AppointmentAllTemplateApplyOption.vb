' Lookup entry that stores an appointment template duration type by integer ID only, without
' resolving it to an object.
Namespace Lookup
    <Serializable()>
    Public Class AppointmentAllTemplateApplyOption
        Inherits LookupBase

#Region "Properties"

        ''' <summary>
        ''' Plain stored value; nothing checks that a matching duration type exists.
        ''' </summary>
        Public Property AppointmentTemplateDurationTypeID As Integer
            Get
                Return Me._AppointmentTemplateDurationTypeID
            End Get
            Set(ByVal value As Integer)
                _AppointmentTemplateDurationTypeID = value
            End Set
        End Property
        Private _AppointmentTemplateDurationTypeID As Integer

#End Region

    End Class
End Namespace
