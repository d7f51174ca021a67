' Lookup entry for appointment reschedule reasons with the same three independent flags as the
' cancel reasons: IsOnline, IsClinic and IsSystemDefined. Each is a plain stored Boolean, and no
' rule between them is enforced.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    Public Class AppointmentRescheduleReason
        Inherits LookupBase

#Region "   Properties  "

        <DataMember()> _
        Public Property IsOnline() As Boolean
            Get
                Return m_IsOnline
            End Get
            Set(ByVal value As Boolean)
                m_IsOnline = value
            End Set
        End Property
        Private m_IsOnline As Boolean


        ''' <summary>
        ''' Independent of IsOnline; both, one, or neither may be set.
        ''' </summary>
        <DataMember()> _
       Public Property IsClinic() As Boolean
            Get
                Return m_IsClinic
            End Get
            Set(ByVal value As Boolean)
                m_IsClinic = value
            End Set
        End Property
        Private m_IsClinic As Boolean


        ''' <summary>
        ''' Stored flag only; this class gives it no behaviour of its own.
        ''' </summary>
        <DataMember()> _
       Public Property IsSystemDefined() As Boolean
            Get
                Return m_IsSystemDefined
            End Get
            Set(ByVal value As Boolean)
                m_IsSystemDefined = value
            End Set
        End Property
        Private m_IsSystemDefined As Boolean

#End Region

    End Class
End Namespace
