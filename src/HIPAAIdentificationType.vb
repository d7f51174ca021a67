' Holds an identification type's description, a RecMode number and start and end dates.
#Region "HIPAAIdentificationType"
Public Class HIPAAIdentificationType
    Public Property HIPAAIdentificationType_pk As Integer
    Public Property Description As String
    Public Property RecMode As Integer
    Public Property StartDate As Date
    Public Property EndDate As Date
End Class
#End Region
