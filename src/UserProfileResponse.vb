' Holds a user's profile and account attributes, along with flags that tell whether email,
' manager, GUID, password expiry and locked status came from an external source. The constructor
' starts Division and Department as empty lists so callers can add to them straight away. ToString
' builds a single comma-separated summary of selected fields.
Imports System.Text
Public Class UserProfileResponse
    Public Property LastName As String
    Public Property FirstName As String
    Public Property MiddleName As String
    Public Property Suffix As String
    Public Property Email As String
    Public Property Division As List(Of String)
    Public Property Department As List(Of String)
    Public Property Manager As String
    Public Property EmailValueLoadedExternally As Boolean = False
    Public Property ManagerValueLoadedExternally As Boolean = False
    Public Property UserID As String
    Public Property PasswordExpiryDate As DateTime
    Public Property GUID As String
    Public Property GUIDValueLoadedExternally As Boolean = False
    Public Property ExceptionMessage As String = Nothing
    Public Property Locked As Boolean
    Public Property UserAccountControl As String
    Public Property UserType As String
    Public Property CRConfig As Boolean
    Public Property CRConfigSpecified As Boolean
    Public Property AccountStatus As String
    Public Property PasswordExpirationDateLoadedExternally As Boolean
    Public Property LockedStatusSpecifiedExternally As Boolean
    Public Property AccountExpirationDate As Date
    Public Property Phone As String

    Public Sub New()
        Department = New List(Of String)
        Division = New List(Of String)
    End Sub

    ''' <summary>
    ''' Only the name fields, email, manager, GUID and non-empty division or department lists are
    ''' written. Account status, dates, lock state, user type and phone are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strbuild As StringBuilder = New StringBuilder()

        ' Each pair ends with a comma, so the result always has a trailing comma, for example
        ' "LastName=X,FirstName=Y,...,GUID=,".
        strbuild.AppendFormat("LastName={0},", LastName)
        strbuild.AppendFormat("FirstName={0},", FirstName)
        strbuild.AppendFormat("MiddleName={0},", MiddleName)
        strbuild.AppendFormat("Suffix={0},", Suffix)
        strbuild.AppendFormat("Email={0},", Email)
        strbuild.AppendFormat("Manager={0},", Manager)
        strbuild.AppendFormat("GUID={0},", GUID)

        ' The null check is there because callers can set the lists to Nothing. A Division of
        ' {"A","B"} is written as "Division=A,B,", with the items joined by the same comma that
        ' separates the fields.
        If Division IsNot Nothing AndAlso Division.Count > 0 Then
            strbuild.AppendFormat("Division={0},", String.Join(",", Division.ToArray()))
        End If
        If Department IsNot Nothing AndAlso Department.Count > 0 Then
            strbuild.AppendFormat("Department={0},", String.Join(",", Department.ToArray()))
        End If
        Return strbuild.ToString()
    End Function

End Class
