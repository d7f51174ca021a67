Namespace Global.Tormevo.Framework.Attributes
    ''' <summary>
    ''' The display text of an enum member, read back by the StringValue extension. It does not
    ''' derive from DescriptionAttribute, so Enums.GetDescription and Enums.FromEnumStringValue
    ''' do not see it.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public NotInheritable Class StringEnumValue
        Inherits Attribute

        Private m_Value As String

        Public Sub New(ByVal value As String)
            m_Value = value
        End Sub

        Public ReadOnly Property Value As String
            Get
                Return m_Value
            End Get
        End Property
    End Class
End Namespace
