''' <summary>
''' Decides whether a replacement detail was communicated. When a void was tried without an issue,
''' void success counts; otherwise issue success counts. A detail of Nothing returns False.
''' </summary>
Public Module EBTReplacementDetailExtensions

  <Runtime.CompilerServices.Extension()>
  Public Function IsSuccessfullyCommunicated(detail As EBTReplacementDetail) As Boolean

    If detail Is Nothing Then
      Return False
    Else
      If detail.TryVoid AndAlso (Not detail.TryIssue) Then
        Return detail.IsSuccessfullyVoided
      Else
        Return detail.IsSuccessfullyIssued
      End If
    End If

  End Function

End Module
