Namespace Global.Tormevo.Framework.Formatting
    ''' <summary>
    ''' One address for display.
    ''' </summary>
    Public Class AddressFormat
        Private m_Address1 As String
        Private m_City As String
        Private m_State As String
        Private m_ZipCode As String

        Public Sub New(ByVal address1 As String, ByVal city As String, ByVal state As String, ByVal zipCode As String)
            m_Address1 = address1
            m_City = city
            m_State = state
            m_ZipCode = zipCode
        End Sub

        ''' <summary>
        ''' "123 Main St, Richmond, Virginia 23219" on one line; empty parts are left out.
        ''' </summary>
        Public ReadOnly Property FormatSingleLineForText As String
            Get
                Return US.JoinParts(", ", m_Address1, m_City, US.JoinParts(" ", m_State, m_ZipCode))
            End Get
        End Property
    End Class
End Namespace
