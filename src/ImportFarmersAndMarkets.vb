' Parses fixed-width text of farmer ("F") and market ("M") records and reconciles it with existing
' markets and farmers, filling the New and Modified lists and appending a summary to ResultsMsg.
' The constructor splits the text into lines. ProcessMarkets and ProcessFarmers each send the
' lines of their type through Parseline, then match the imported records to existing ones by key.
' ExistingMarkets must be set before either Process call, because Parseline reads it.
' ExistingFarmers must be set before ProcessFarmers. The default contract dates and
' CurrentFarmersMarketSeasonID are copied onto the parsed records.
Imports System.Text.RegularExpressions


Public Class ImportFarmersAndMarkets
  ''' <summary>
  ''' Fields are fixed-width: 1 character of record type, 10 of stamp, 100 of name and 10 of link,
  ''' then a Status that runs to the end of the line. A line shorter than 122 characters does not
  ''' match, so every group comes back empty.
  ''' </summary>
  Private pattern As String = "^(?<RecordType>.{1})(?<Stamp>.{10})(?<Name>.{100})(?<Link>.{10})(?<Status>.+)$"

  Public Property CurrentFarmersMarketSeasonID As Integer = 0
  Public Property DefaultContractBeg As DateTime
  Public Property DefaultContractEnd As DateTime
  Public Property ExistingMarkets As List(Of FarmersMarket)
  Public Property ImportedMarkets As New Dictionary(Of String, FarmersMarket)
  Public Property ExistingFarmers As List(Of FarmersMarketVendor)
  Public Property ImportedFarmers As New Dictionary(Of String, FarmersMarketVendor)
  ''' <summary>
  ''' Keyed by market Code and filled by Parseline from ExistingMarkets. Farmers' Link values are
  ''' looked up here.
  ''' </summary>
  Public Property DicExistingMarkets As New Dictionary(Of String, FarmersMarket)
  Private DuplicateFarmerStampCount As Integer = 0
  Private DuplicateMarketStampCount As Integer = 0
  Private FarmersWithNoMarket As Integer = 0
  Public Property NewMarkets As New List(Of FarmersMarket)
  Public Property NewFarmers As New List(Of FarmersMarketVendor)
  Public Property ModifiedMarkets As New List(Of FarmersMarket)
  Public Property ModifiedFarmers As New List(Of FarmersMarketVendor)
  Public Property ResultsMsg As String = ""
  Private m_Lines As String()

  Public Sub New(ByVal text As String)
    ' Only CR LF separates records. Text that uses bare LF line endings stays as a single element.
    m_Lines = Split(text, vbCrLf)
  End Sub
  Public Sub ProcessMarkets(newSeason As Boolean)
    For Each line In m_Lines
      If line.StartsWith("M") Then
        Parseline(line)
      End If
    Next

    Dim processedCodes As New List(Of String)

    ' Every existing code is recorded, whether or not it matched. The insert pass therefore yields
    ' only imported codes with no existing counterpart. For example, existing A,B and imported B,C
    ' gives: A deactivated if active, B compared, C new.
    For Each existingMarket In ExistingMarkets
      processedCodes.Add(existingMarket.Code)
      If ImportedMarkets.ContainsKey(existingMarket.Code) Then
        Dim importedMarket = ImportedMarkets(existingMarket.Code)
        Dim changeFlag As Boolean = False
        ' check name
        If Not existingMarket.Name = importedMarket.Name Then
          existingMarket.Name = importedMarket.Name
          changeFlag = True
        End If
        ' check active status
        If Not existingMarket.IsActive.HasValue OrElse existingMarket.IsActive <> importedMarket.IsActive Then
          existingMarket.IsActive = importedMarket.IsActive
          changeFlag = True
        End If
        'set dates on new season
        If newSeason Then
          existingMarket.EffectiveDate = DefaultContractBeg
          existingMarket.ExpiryDate = DefaultContractEnd
          changeFlag = True
        End If

        If changeFlag Then
          ModifiedMarkets.Add(existingMarket)
        End If
      Else
        ' not in import so deactivate
        If existingMarket.IsActive = True Then
          existingMarket.IsActive = False
          ModifiedMarkets.Add(existingMarket)
        End If
      End If

    Next

    'Inserted Markets
    For Each newMarket In ImportedMarkets.Values
      If Not processedCodes.Contains(newMarket.Code) Then
        NewMarkets.Add(newMarket)
      End If
    Next
    ' ResultsMsg is appended to, never reset, so a later ProcessFarmers call adds its lines after
    ' these.
    ResultsMsg += "Inserted " & Me.NewMarkets.Count & " new Markets." & vbCrLf
    ResultsMsg += "Updated " & Me.ModifiedMarkets.Count & " existing Markets." & vbCrLf
    If DuplicateMarketStampCount > 0 Then ResultsMsg += DuplicateMarketStampCount & " duplcate Market(s) could not be added. " & vbCrLf
  End Sub
  ''' <summary>
  ''' Farmers are matched by Stamp. A farmer whose Link equals the Code of no market in
  ''' ExistingMarkets is counted as without a market and not added.
  ''' </summary>
  Public Sub ProcessFarmers()
    For Each line In m_Lines
      If line.StartsWith("F") Then
        Parseline(line)
      End If
    Next
    Dim processedCodes As New List(Of String)

    ' Unlike markets, matched farmers keep their dates; only the name and active status are
    ' compared.
    For Each existingFarmer In ExistingFarmers
      processedCodes.Add(existingFarmer.Stamp)
      If ImportedFarmers.ContainsKey(existingFarmer.Stamp) Then
        Dim importedFarmer = ImportedFarmers(existingFarmer.Stamp)
        Dim changeFlag As Boolean = False
        ' check name
        If Not existingFarmer.Name = importedFarmer.Name Then
          existingFarmer.Name = importedFarmer.Name
          changeFlag = True
        End If
        ' check active status
        If Not existingFarmer.IsActive.HasValue OrElse existingFarmer.IsActive <> importedFarmer.IsActive Then
          existingFarmer.IsActive = importedFarmer.IsActive
          changeFlag = True
        End If

        If changeFlag Then
          ModifiedFarmers.Add(existingFarmer)
        End If
      Else
        ' not in active import so deactivate
        If existingFarmer.IsActive = True Then
          existingFarmer.IsActive = False
          ModifiedFarmers.Add(existingFarmer)
        End If
      End If

    Next

    'Inserted new farmers
    For Each newFarmer In ImportedFarmers.Values
      If Not processedCodes.Contains(newFarmer.Stamp) Then
        NewFarmers.Add(newFarmer)
      End If
    Next
    ResultsMsg += "Inserted " & Me.NewFarmers.Count & " new Farmers." & vbCrLf
    ResultsMsg += "Updated " & Me.ModifiedFarmers.Count & " existing Farmers." & vbCrLf
    If DuplicateFarmerStampCount > 0 Then ResultsMsg += DuplicateFarmerStampCount & " duplicate Farmer(s) could not be added. " & vbCrLf
    If FarmersWithNoMarket > 0 Then ResultsMsg += FarmersWithNoMarket & " Farmer(s) without a Market could not be added. " & vbCrLf
  End Sub
  Private Sub Parseline(ByVal line As String)
    ' put in collection for lookup with stamp as key
    For Each market In ExistingMarkets
      If Not DicExistingMarkets.ContainsKey(market.Code) Then DicExistingMarkets.Add(market.Code, market)
    Next
    Dim regex As New Regex(pattern)
    Dim recordMatch As Match = regex.Match(line)
    ' A line that did not match has an empty RecordType and falls into the market branch, where
    ' CBool on the empty Status throws.
    If recordMatch.Groups("RecordType").Value = "F" Then
      'Import Farmers
      Dim newFarmer As New FarmersMarketVendor
      newFarmer.Name = Left(recordMatch.Groups("Name").Value.Trim, 100)
      ' Status is read with CBool, so it must be text CBool accepts, such as True/False or a
      ' number.
      newFarmer.IsActive = CBool(recordMatch.Groups("Status").Value)
      newFarmer.FarmersMarketSeasonID = CurrentFarmersMarketSeasonID
      Dim stamp As String = recordMatch.Groups("Stamp").Value.Trim
      ' The stamp is also stored as a WIC ID history entry spanning the default contract dates.
      Dim wicId As New FarmersMarketVendorWICIdHistory()
      wicId.WICId = recordMatch.Groups("Stamp").Value.Trim
      wicId.EffectiveDate = DefaultContractBeg
      wicId.ExpiryDate = DefaultContractEnd
      newFarmer.Historys.Add(wicId)
      Dim linkstamp As String = recordMatch.Groups("Link").Value.Trim
      ' The link is checked only against existing markets. A farmer whose market first appears in
      ' the same import is counted as having no market.
      Dim linkmatch As Boolean = DicExistingMarkets.ContainsKey(linkstamp)
      If Not linkmatch Then
        FarmersWithNoMarket += 1
        Return
      End If
      newFarmer.FarmersMarketID = Me.DicExistingMarkets(linkstamp).ID
      ' The market check comes before the duplicate check, so a repeated stamp with an unknown
      ' link is counted as having no market. Otherwise the first record with a stamp wins and
      ' later ones are only counted.
      If ImportedFarmers.ContainsKey(stamp) Then
        DuplicateFarmerStampCount += 1
      Else
        ImportedFarmers.Add(stamp, newFarmer)
      End If
    Else
      'Import Markets
      Dim newMarket As New FarmersMarket
      newMarket.Code = recordMatch.Groups("Stamp").Value.Trim
      ' The name is trimmed, then cut to 50 characters, whereas farmer names are cut to 100.
      newMarket.Name = Left(recordMatch.Groups("Name").Value.Trim, 50)
      newMarket.IsActive = CBool(recordMatch.Groups("Status").Value)
      newMarket.EffectiveDate = DefaultContractBeg
      newMarket.ExpiryDate = DefaultContractEnd
      ' The first market with a given code is kept; later ones only raise the duplicate count.
      If Not ImportedMarkets.ContainsKey(newMarket.Code) Then
        ImportedMarkets.Add(newMarket.Code, newMarket)
      Else
        DuplicateMarketStampCount += 1
      End If
    End If
  End Sub

End Class
