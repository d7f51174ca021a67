' Carries integer low and high bounds and a description for one dietary age category, deriving
' from ModelBase rather than LookupBase. Unlike FoodAgeCategory, it has no shared loader or lookup
' logic of its own.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class DietaryAgeCategory
        Inherits ModelBase

        ''' <summary>
        ''' No check keeps LowValue at or below HighValue; both default to zero.
        ''' </summary>
        <DataMember()> Public Property LowValue() As Integer
            Get
                Return m_LowValue
            End Get
            Set(ByVal value As Integer)
                m_LowValue = value
            End Set
        End Property
        Private m_LowValue As Integer
        <DataMember()> Public Property HighValue() As Integer
            Get
                Return m_HighValue
            End Get
            Set(ByVal value As Integer)
                m_HighValue = value
            End Set
        End Property
        Private m_HighValue As Integer
        <DataMember()> Public Property Description() As String
            Get
                Return m_Description
            End Get
            Set(ByVal value As String)
                m_Description = value
            End Set
        End Property
        Private m_Description As String
    End Class
End Namespace
