Partial Public Class AppUser

    ''' <summary>
    ''' The outcome the security and login services report for a login, a user name check or a
    ''' password change. Values start at 1, so a status the service never set matches no outcome.
    ''' </summary>
    Public Enum ReturnCode
        LoginSuccess = 1
        FirstTimeLogin = 2
        PasswordReset = 3
        PasswordExpiryNotification = 4
        PasswordAlreadyExpiredOrExpiringToday = 5
        PasswordChanged = 6
        UserDoesNotExists = 7
        UserAlreadyExists = 8
    End Enum

End Class
