' Carries the password, lockout, session-timeout and account-deactivation settings for one kind of
' app user, and reads and writes them through the security data service. GetSecurityConfiguration
' loads a configuration by user type ID, and UpdateSecurityConfiguration sends the whole instance
' back.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup
Imports Tormevo.Common.Server.Utilities

<DataContract()> Public Class SecurityConfiguration
    Inherits ModelBase

    <DataMember()> Public Property AppUserType() As AppUserType

    <DataMember()> Public Property PasswordExpirationInDays() As Integer

    <DataMember()> Public Property ExpirationNotificationInDays() As Integer

    <DataMember()> Public Property UniquePasswordPeriodInDays() As Integer

    <DataMember()> Public Property MaximumFailedAttempts() As Integer

    <DataMember()> Public Property ReattemptWaitPeriodInMinutes() As Integer

    <DataMember()> Public Property TimeoutPeriodInMinutes() As Integer

    <DataMember()> Public Property AccountDeactivationPeriodInDays() As Integer

    <DataMember()> Public Property ResetPasswordExpiryDays() As Integer

    <DataMember()> Public Property PasswordMinimumCharacters() As Integer

    <DataMember()> Public Property PasswordMaximumCharacters() As Integer

    <DataMember()> Public Property PasswordMinimumUppercase() As Integer

    <DataMember()> Public Property PasswordMinimumNumeric() As Integer

    <DataMember()> Public Property PasswordMinimumSpecial() As Integer

    ''' <summary>
    ''' Independent of AppUserType: setting either one leaves the other unchanged, so the two agree
    ''' only if callers set both.
    ''' </summary>
    <DataMember()> Public Property AppUserTypeID() As Integer

    <DataMember()> Public Property SessionToken() As String

#Region "Methods"

    ''' <summary>
    ''' Updates the security configuration values.
    ''' </summary>
    Public Function UpdateSecurityConfiguration() As Integer
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        ' Passes the whole instance, so every property, SessionToken included, reaches the service
        ' as currently set; the Integer result is whatever the service returns.
        Return objDB.UpdateSecurityConfiguration(Me)
    End Function

    ''' <summary>
    ''' Retrieves Security Configuration based on the UserType passed.
    ''' </summary>
    ''' <param name="UserTypeID">The user type whose configuration is retrieved.</param>
    Public Shared Function GetSecurityConfiguration(UserTypeID As Integer) As SecurityConfiguration
        Dim objDB As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        ' A service is obtained per call and nothing is cached here, so each call goes to the data
        ' service.
        Return objDB.GetSecurityConfiguration(UserTypeID)
    End Function

#End Region
End Class
