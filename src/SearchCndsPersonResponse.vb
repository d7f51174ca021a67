Imports System.Collections.ObjectModel

''' <summary>
''' Class to hold the client's response to a patient search request. One response is sent back that may or not hold matching patients
''' </summary>
Public Class SearchCndsPersonResponse
    Public Property IsSuccess As Boolean
    Public Property Message As String
    Public Property CompleteResponse As String
    ''' <summary>
    ''' ObservableCollection raises change notifications, so bound views update as persons are
    ''' added.
    ''' </summary>
    Public Property MatchingPersons As ObservableCollection(Of CndsPerson)

    Public Sub New()
        MatchingPersons = New ObservableCollection(Of CndsPerson)
    End Sub
End Class
