''' <summary>
''' Carries an authentication outcome, and ToString writes all three fields as comma-separated
''' name=value pairs.
''' </summary>
Public Class UserAuthenticationResponse
    Public Property IsAuthenticated As Boolean
    Public Property ResponseCode As String
    Public Property ResponseMessage As String
    Public Overrides Function ToString() As String
        Return String.Format("IsAuthenticated={0},ResponseCode={1},ResponseMessage={2}", IsAuthenticated, ResponseCode, ResponseMessage)
    End Function
End Class
