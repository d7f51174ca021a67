' Saves farmers market food instruments and participations through the food data service, then
' writes the returned IDs back onto the caller's objects. PopulateIDs matches them by position, so
' the lists must keep the order in which they were saved.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FarmersMarketFIAndParticipation

#Region "Saving"
    Public Shared Function SaveData(FarmersMarketFIandParticipations As List(Of FarmersMarketFIAndParticipation)) As Tormevo.Model.FarmersMarketIssuanceReturnObject
        Return DataServicesFactory.GetFoodDataService.InsertFMFoodInstrumentAndParticipations(FarmersMarketFIandParticipations)
    End Function
#End Region

    Public Shared Sub PopulateIDs(ReturnObject As Tormevo.Model.FarmersMarketIssuanceReturnObject, ByRef listOfFIs As List(Of FarmersMarketFoodInstrument), ByRef listOfParticipation As List(Of FarmersMarketParticipation))
        ' A count mismatch leaves every object unchanged. FMSerialNumbers is read at the same
        ' indexes as the IDs.
        If ReturnObject.FMFoodInstrumentIDs.Count <> listOfFIs.Count Then
            Exit Sub
        End If

        'Assign FI and Serial Numbers
        For i As Integer = 0 To ReturnObject.FMFoodInstrumentIDs.Count - 1
            listOfFIs(i).ID = ReturnObject.FMFoodInstrumentIDs(i)
            listOfFIs(i).SerialNumber = ReturnObject.FMSerialNumbers(i)
        Next

        'Assign Participation IDs
        Dim iIndex As Integer = 0
        Dim pIndex As Integer = 0
        For Each itempParticipation In listOfParticipation
            With itempParticipation
                ' Each participation takes its returned ID in order, and its links point back to it.
                .ID = ReturnObject.ParticipationIDs(pIndex)
                pIndex += 1
                For Each itempParticipationToInstruments In .ParticipationToFarmersMarketFoodInstruments
                    With itempParticipationToInstruments
                        .FarmersMarketFoodInstrumentID = ReturnObject.FMFoodInstrumentIDs(iIndex)
                        .FarmersMarketParticipationID = itempParticipation.ID
                        iIndex += 1
                    End With
                Next
            End With
        Next
    End Sub

End Class
