''' <summary>
''' Extension methods that read outcomes from request/response pairs and split lists of them.
''' IsSuccess and IsFailure return False for a missing pair or response, so a pair with no response
''' counts as neither. IsUnrecoverableFailure treats an adjust-benefits request as unrecoverable
''' only when its response error code is in the configured list of unrecoverable codes, while for
''' any other request type every failure counts. GetRequests and GetResponses keep list order and
''' return an empty list when the list is missing.
''' </summary>
Public Module EBTRequestResponsePairExtensions

   <System.Runtime.CompilerServices.Extension()> _
   Public Function IsSuccess(Of T)(pair As EBTRequestResponsePair(Of T)) As Boolean

       Return (pair IsNot Nothing AndAlso pair.Response IsNot Nothing AndAlso pair.Response.IsSuccess)

   End Function

   <System.Runtime.CompilerServices.Extension()> _
   Public Function IsFailure(Of T)(pair As EBTRequestResponsePair(Of T)) As Boolean

       Return (pair IsNot Nothing AndAlso pair.Response IsNot Nothing AndAlso Not pair.Response.IsSuccess)

   End Function

   <System.Runtime.CompilerServices.Extension()> _
   Public Function IsUnrecoverableFailure(Of T)(pair As EBTRequestResponsePair(Of T)) As Boolean

       Dim result As Boolean

       If TypeOf (pair.Request) Is EBTAdjustBenefitsRequest Then
           result = (pair.Response IsNot Nothing AndAlso EBTConfiguration.GetUnrecoverableEBTAdjustBenefitsErrorCodes.Contains(pair.Response.ErrorCode))
       Else
           result = IsFailure(pair)
       End If
       Return result
   End Function

   <System.Runtime.CompilerServices.Extension()> _
   Public Function GetRequests(Of T)(pairs As List(Of EBTRequestResponsePair(Of T))) As List(Of T)

       Dim result As List(Of T)

       result = New List(Of T)

       If (pairs IsNot Nothing) Then
           pairs.ForEach(Sub(p) result.Add(p.Request))
       End If

       Return result

   End Function

   <System.Runtime.CompilerServices.Extension()> _
   Public Function GetResponses(Of T)(pairs As List(Of EBTRequestResponsePair(Of T))) As List(Of EBTResponseMessage)

       Dim result As List(Of EBTResponseMessage)

       result = New List(Of EBTResponseMessage)

       If (pairs IsNot Nothing) Then
           pairs.ForEach(Sub(p) result.Add(p.Response))
       End If

       Return result

   End Function

End Module
