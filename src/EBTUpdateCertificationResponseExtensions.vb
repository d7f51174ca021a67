''' <summary>
''' Extension methods that judge whether an EBTUpdateCertificationResponse was communicated and
''' flatten its exchanges. A missing response counts as communicated. The EBA part passes when no
''' update was needed, or when its pair exists and is not an unrecoverable failure. The adjust part
''' passes when the list is missing or none of its pairs failed, recoverable or not.
''' IsSuccessfullyCommunicated needs both parts. GetRequests and GetResponses list the
''' adjust-benefit entries first and then the EBA entry, which is added only when that pair and its
''' request exist; a missing adjust list adds nothing, because the list extensions accept Nothing.
''' </summary>
Public Module EBTUpdateCertificationResponseExtensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsEBAUpdateSuccessfullyCommunicated(response As EBTUpdateCertificationResponse) As Boolean

        Return (response Is Nothing OrElse (Not response.IsEBAUpdateNeeded OrElse (response.EBAUpdatePair IsNot Nothing AndAlso Not response.EBAUpdatePair.IsUnrecoverableFailure)))

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsAdjustBenefitPairsSuccessfullyCommunicated(response As EBTUpdateCertificationResponse) As Boolean

        Return (response Is Nothing OrElse response.AdjustBenefitPairs Is Nothing OrElse Not response.AdjustBenefitPairs.Any(Function(r) r.IsFailure))

    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsSuccessfullyCommunicated(response As EBTUpdateCertificationResponse) As Boolean
        Return response.IsEBAUpdateSuccessfullyCommunicated AndAlso response.IsAdjustBenefitPairsSuccessfullyCommunicated
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetRequests(response As EBTUpdateCertificationResponse) As List(Of Object)

        Dim result As List(Of Object)

        result = New List(Of Object)

        If (response IsNot Nothing) Then

            result.AddRange(response.AdjustBenefitPairs.GetRequests())

            If (response.EBAUpdatePair IsNot Nothing AndAlso response.EBAUpdatePair.Request IsNot Nothing) Then
                result.Add(response.EBAUpdatePair.Request)
            End If

        End If

        Return result


    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetResponses(response As EBTUpdateCertificationResponse) As List(Of EBTResponseMessage)

        Dim result As List(Of EBTResponseMessage)

        result = New List(Of EBTResponseMessage)

        If (response IsNot Nothing) Then

            result.AddRange(response.AdjustBenefitPairs.GetResponses())

            If (response.EBAUpdatePair IsNot Nothing AndAlso response.EBAUpdatePair.Request IsNot Nothing) Then
                result.Add(response.EBAUpdatePair.Response)
            End If

        End If

        Return result


    End Function

End Module
