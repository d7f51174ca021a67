' Carries one clinic row from a search as auto-implemented properties, with an empty constructor
' and empty regions. ID and LocalAgencyID default to 0, and the text fields stay Nothing until a
' caller fills them.
#Region " Imports "
#End Region


Public Class ClinicSearch_Result

#Region " Constructors "

  Public Sub New()
  End Sub

#End Region

#Region " Public Methods "
#End Region

#Region " Public Functions "
#End Region

#Region " Public Properties "

  Public Property ID As Integer
  Public Property AlternateId As String
  Public Property ClinicName As String
  Public Property StreetAddress1 As String
  Public Property StreetAddress2 As String
  Public Property City As String
  Public Property State As String
  Public Property ZipCode As String
  Public Property Number As String
  Public Property ContactName As String
  Public Property ContactNumber As String
  Public Property LocalAgencyID As Integer

#End Region

#Region " Public Fields "
#End Region

#Region " Private Methods "
#End Region

#Region " Private Functions "
#End Region

#Region " Private Fields "
#End Region

End Class
