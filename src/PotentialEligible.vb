' Holds one uploaded potential-eligible population data set, made of header values plus a list of
' detail rows, and serializes it as a data contract. The shared search and delete calls, Save and
' the duplicate check all hand off to the finance data service from DataServicesFactory.
' ProcessPotentialEligibleData reads a comma-separated file in three parts. A five-field header
' fills this object's properties and picks the unit type. Each later row of ten or more fields is
' matched against counties, local agencies, clinics, states and ZIP codes, and a single-field
' trailer row is checked against the number of rows read. Only after every line is read does it
' attach the kept rows and call Save, which stores the returned ID on this instance.
Imports System.Runtime.Serialization
<DataContract()>
Public Class PotentialEligible
    Inherits ModelBase

    ''' <summary>
    ''' name
    ''' </summary>
    <DataMember()> Public Property Name As String
    ''' <summary>
    ''' descirption
    ''' </summary>
    <DataMember()> Public Property Description As String
    ''' <summary>
    ''' unit type
    ''' </summary>
    <DataMember()> Public Property PotentialEligibleTypeID As Integer
    ''' <summary>
    ''' upload date
    ''' </summary>
    <DataMember()> Public Property UploadDate As Date
    ''' <summary>
    ''' tracking date
    ''' </summary>
    <DataMember()> Public Property TrackingDate As Date

    ''' <summary>
    ''' represented year
    ''' </summary>
    <DataMember()> Public Property RepresentedYear As Integer

    ''' <summary>
    ''' potential eligible population 
    ''' </summary>
    <DataMember()> Public Property PotentialEligibleDetail As List(Of PotentialEligibleDetail)

    ''' <summary>
    ''' Finds the configured lookup entry whose ID equals PotentialEligibleTypeID. Single throws
    ''' when no entry or more than one entry matches, for example while the ID is still 0 before a
    ''' header has set it.
    ''' </summary>
    ReadOnly Property PotentialEligibilityType As Lookup.PotentialEligibleType
        Get
            Return Configuration.Current.PotentialEligibleType.Where(Function(o) o.ID = PotentialEligibleTypeID).Single
        End Get
    End Property

    ''' <summary>
    '''Search EligibleType
    ''' </summary>
    ''' <param name="PotentialEligibleTypeID"></param>
    ''' <param name="StartDate"></param>
    ''' <param name="EndDate"></param>
    Public Shared Function SearchPotentialEligibleData(PotentialEligibleTypeID As Integer, StartDate As Date?, EndDate As Date?) As List(Of PotentialEligible)

        ' The filters pass through unchanged; a Nothing start or end date is forwarded as is, and
        ' the data service decides what it means.
        Return DataServicesFactory.GetFinanceDataService().SearchPotentialEligibleData(PotentialEligibleTypeID, StartDate, EndDate)

    End Function

    ''' <summary>
    ''' Delete Potential Eligible Population Data
    ''' </summary>
    ''' <param name="PotentialEligibleID"></param>
    Public Shared Function DeletePotentialEligibleData(PotentialEligibleID As Integer) As Boolean
        ' Returns the data service's Boolean result directly, with no check on the ID in this
        ' class.
        Return DataServicesFactory.GetFinanceDataService().DeletePotentialEligibleData(PotentialEligibleID)
    End Function

    ''' <summary>
    ''' Process Potential Eligible Population File
    ''' </summary>
    ''' <param name="Path"></param>
    Public Function ProcessPotentialEligibleData(Path As String, ByRef ErrorMessage As String) As Boolean
        ' Kept rows collect here and are attached to the object only after the loop ends without
        ' an early return, so a rejected file leaves PotentialEligibleDetail as it was.
        Dim potentialEligibleDetails As New List(Of PotentialEligibleDetail)

        Dim reader As IO.StreamReader = Nothing
        ' Incremented once per row that fails its level check.
        Dim recCount As Integer = 0
        ' Display name of the unit type, used only in the unmatched-record message after saving.
        Dim potenitalEligibleType As String = ""

        ' The extension is compared ordinally and ignoring case, so "DATA.CSV" is accepted.
        If IO.Path.GetExtension(Path).Equals(".csv", StringComparison.OrdinalIgnoreCase) Then
            Try
                ' Opening has its own Try so a failure returns a specific message instead of an
                ' exception; reader is still Nothing at that point, so the close branch does
                ' nothing.
                reader = New IO.StreamReader(Path)
            Catch ex As Exception
                ErrorMessage = "Unable to open file. Please make sure the file is available and not being used by another process."
                If reader IsNot Nothing Then
                    reader.Close()
                    reader = Nothing
                End If
                Return False
            End Try

            ' The Finally closes the reader on every exit from here on, including exceptions from
            ' parsing, lookups or Save, which are not caught and reach the caller.
            Try
            ' The first line is the header. An empty file yields Nothing, read as an empty
            ' line, which Split turns into a single empty field, failing the five-field check below.
            Dim line = reader.ReadLine()
            line = If(line, String.Empty).Trim()
            ' The Visual Basic Split breaks on every comma, quoted or not. The header must have
            ' exactly five fields: name, tracking date, represented year, description and a unit
            ' type letter.
            Dim headerrow() As String = Split(line, ",")

            If headerrow IsNot Nothing AndAlso headerrow.Count = 5 Then
                Name = headerrow(0)
                ' In Visual Basic, a string compared with = Nothing is also equal when it is
                ' empty, so an empty first field stops here.
                If Name = Nothing Then
                    ErrorMessage = "Potential eligible population set name is missing. "
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader = Nothing
                    End If
                    Return False
                End If

                ' The date field must be eight characters in month, day, year order; it is rebuilt
                ' as "MM/DD/YYYY" and parsed under the current culture, so "03152023" becomes
                ' "03/15/2023". An unparsable value makes Date.Parse throw to the caller.
                If headerrow(1).Length = 8 Then TrackingDate = Date.Parse($"{headerrow(1).Substring(0, 2)}/{headerrow(1).Substring(2, 2)}/{headerrow(1).Substring(4, 4)}")

                ' Any length other than eight leaves TrackingDate at its earlier value; on a new
                ' instance that is the default date, which equals Nothing and ends the import
                ' here.
                If TrackingDate = Nothing Then
                    ErrorMessage = "Potential eligible population estimated date is missing or is not in the correct format. "
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader = Nothing
                    End If
                    Return False
                End If

                ' The text is converted to Integer implicitly, so a field of "0" fails the check
                ' below and non-numeric text throws before reaching it.
                RepresentedYear = headerrow(2)
                If RepresentedYear = 0 Then
                    ErrorMessage = "Potential eligible population represented year is missing. "
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader = Nothing
                    End If
                    Return False
                End If

                Description = headerrow(3)
                If Description = Nothing Then
                    ErrorMessage = "Potential Eligible data set description is missing. "
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader = Nothing
                    End If
                    Return False
                End If

                ' The upload date is set to the current time only after name, date, year and
                ' description have passed.
                UploadDate = TormevoDateTime.Now()
                ' The fifth field is one case-sensitive letter mapped to a type ID and display
                ' name; "Z" gives ID 5 and "ZIP Code", while "z" or an unknown letter gives 0. The
                ' ID later decides which failed lookup marks a row as unmatched.
                Select Case headerrow(4)
                    Case "C"
                        Me.PotentialEligibleTypeID = 4
                        potenitalEligibleType = "County"
                    Case "T"
                        Me.PotentialEligibleTypeID = 8
                        potenitalEligibleType = "Census Tract"
                    Case "Z"
                        Me.PotentialEligibleTypeID = 5
                        potenitalEligibleType = "ZIP Code"
                    Case "X"
                        Me.PotentialEligibleTypeID = 6
                        potenitalEligibleType = "ZIP+4 Code"
                    Case "Y"
                        Me.PotentialEligibleTypeID = 7
                        potenitalEligibleType = "ZIP Code Tabulation Area"
                    Case "L"
                        Me.PotentialEligibleTypeID = 1
                        potenitalEligibleType = "Local Agency"
                    Case "I"
                        Me.PotentialEligibleTypeID = 2
                        potenitalEligibleType = "Clinic"
                    Case "S"
                        Me.PotentialEligibleTypeID = 3
                        potenitalEligibleType = "State"
                    Case Else
                        Me.PotentialEligibleTypeID = 0
                End Select

                If PotentialEligibleTypeID = 0 Then
                    ErrorMessage = "Potential eligible population unit type is missing. "
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader = Nothing
                    End If
                    Return False
                End If

                ' The duplicate query runs only once all five header values are valid; a match
                ' stops the import before any body row is read.
                Dim isDuplicateFile = IsPotentialEligibleFileDuplicate(Name, TrackingDate, RepresentedYear, Description, PotentialEligibleTypeID)

                If isDuplicateFile Then
                    ErrorMessage = "File with similar header already exists. "
                    If reader IsNot Nothing Then
                        reader.Close()
                        reader = Nothing
                    End If
                    Return False
                End If

                ' Each remaining line is a data row with ten or more fields, a trailer with one
                ' non-blank field, or an error. A trailer does not end the loop, so any later
                ' lines are still read.
                While Not reader.EndOfStream

                    Dim bodyrow() As String
                    Dim lineBody As String = reader.ReadLine()
                    bodyrow = Split(lineBody, ",")

                    ' Set when a lookup required by the file's unit type fails; a flagged row is
                    ' counted in recCount and left out of the saved list.
                    Dim flag As Boolean = False
                    ' Fields 0 to 9 are county FIPS code, local agency name, clinic name, state
                    ' abbreviation, county name, ZIP, ZIP+4, census tract, ZCTA and count; field
                    ' 10, the category letter, is optional.
                    If bodyrow IsNot Nothing AndAlso bodyrow.Length > 9 Then

                        Dim eachEligible As New PotentialEligibleDetail
                        ' Blank fields give Nothing without a lookup. FIPS codes and state
                        ' abbreviations compare exactly, while agency and clinic names compare
                        ' after both sides are upper-cased and trimmed; FirstOrDefault takes the
                        ' first match.
                        Dim fipsCounty = If(String.IsNullOrWhiteSpace(bodyrow(0)), Nothing, County.GetAllCounties().Where(Function(e) e.FIPSCode.Equals(bodyrow(0))).FirstOrDefault)
                        Dim la = If(String.IsNullOrWhiteSpace(bodyrow(1)), Nothing, LocalAgency.GetAllLocalAgencies().Where(Function(e) e.LocalAgencyName.ToUpper.Trim = bodyrow(1).ToUpper.Trim).FirstOrDefault)
                        Dim matchedClinic = If(String.IsNullOrWhiteSpace(bodyrow(2)), Nothing, DataServicesFactory.GetCommonDataservice.GetAllClinics().Where(Function(e) e.ClinicName.ToUpper.Trim = bodyrow(2).ToUpper.Trim).FirstOrDefault)
                        Dim state = If(String.IsNullOrWhiteSpace(bodyrow(3)), Nothing, Configuration.Current.AddressStates.Where(Function(e) e.Abbreviation = bodyrow(3)).FirstOrDefault)

                        Dim cntCounty As County = Nothing
                        If Not String.IsNullOrWhiteSpace(bodyrow(4)) Then
                            ' The name is upper-cased and the word "COUNTY" removed, so "Dane
                            ' County" becomes "DANE", then compared exactly with CountyName.
                            Dim countyName As String = bodyrow(4).ToUpper().Replace("COUNTY", "").Trim
                            Dim stateids As New List(Of Integer)
                            ' When the state column matched, only counties of that state are
                            ' searched, so a name shared by several states resolves to that
                            ' state's county; otherwise the first county with the name is taken.
                            If (IsNothing(state)) Then
                                cntCounty = County.GetAllCounties().Where(Function(e) e.CountyName = countyName).FirstOrDefault
                            Else
                                stateids.Add(state.ID)
                                cntCounty = County.GetAllCounties(stateids).Where(Function(e) e.CountyName = countyName).FirstOrDefault
                            End If
                        End If

                        Dim zc As ZipCode = Nothing
                        ' Values shorter than five characters get leading zeros, so "501" becomes
                        ' "00501"; the lookup below still runs only when the original field is not
                        ' blank.
                        Dim zipCodeValue = bodyrow(5)
                        'To fix inconsitent zipcodes in data file with leading 0
                        If zipCodeValue.Length < 5 Then
                            zipCodeValue = zipCodeValue.PadLeft(5, "0")
                        End If
                        If Not String.IsNullOrWhiteSpace(bodyrow(5)) Then zc = ZipCode.GetZIPCodeByCode(zipCodeValue)
                        Dim zcv4 As ZipCode = Nothing
                        If Not String.IsNullOrWhiteSpace(bodyrow(6)) Then
                            ' ZIP+4 is padded to 10 characters when it contains a hyphen and to 9
                            ' otherwise, so "12345678" becomes "012345678". The hyphen is removed
                            ' before the lookup, and if the full code is not found the first five
                            ' characters are tried, e.g. "01234" from "01234-5678".
                            If bodyrow(6).Length < If(bodyrow(6).Contains("-"), 10, 9) Then
                                bodyrow(6) = bodyrow(6).PadLeft(If(bodyrow(6).Contains("-"), 10, 9), "0")
                            End If
                            zcv4 = ZipCode.GetZIPCodeByCode(bodyrow(6).Replace("-", ""))
                            If IsNothing(zcv4) AndAlso bodyrow(6).Length > 5 Then zcv4 = ZipCode.GetZIPCodeByCode(bodyrow(6).Substring(0, 5))
                        End If

                        Dim censustract = bodyrow(7)
                        Dim zcta = bodyrow(8)
                        Dim count = bodyrow(9)


                        Dim wictype As String = Nothing
                        If bodyrow.Count > 10 Then wictype = bodyrow(10)

                        Select Case wictype
                            Case "P"
                                wictype = 1
                            Case "B"
                                wictype = 2
                            Case "N"
                                wictype = 3
                            Case "C"
                                wictype = 5
                            Case "I"
                                wictype = 4
                            Case Else
                                wictype = Nothing
                        End Select

                        ' A FIPS match sets the county ID and code; a miss flags the row only for
                        ' unit types 4 and 8 (County and Census Tract).
                        If fipsCounty IsNot Nothing Then
                            eachEligible.CountyID = fipsCounty.ID
                            eachEligible.CountyFipsCode = fipsCounty.FIPSCode
                        Else
                            eachEligible.CountyID = Nothing
                            If PotentialEligibleTypeID = 4 OrElse PotentialEligibleTypeID = 8 Then
                                flag = True
                                recCount += 1
                            End If
                        End If


                        If la IsNot Nothing Then
                            eachEligible.LocalAgencyID = la.ID
                        Else
                            eachEligible.LocalAgencyID = Nothing
                            If PotentialEligibleTypeID = 1 Then
                                flag = True
                                recCount += 1
                            End If
                        End If

                        If matchedClinic IsNot Nothing Then
                            eachEligible.ClinicID = matchedClinic.ID
                        Else
                            eachEligible.ClinicID = Nothing
                            If PotentialEligibleTypeID = 2 Then
                                flag = True
                                recCount += 1
                            End If
                        End If

                        If state IsNot Nothing Then
                            eachEligible.StateID = state.ID
                        Else
                            eachEligible.StateID = Nothing
                            If PotentialEligibleTypeID = 3 Then
                                flag = True
                                recCount += 1
                            End If
                        End If

                        ' A county-name match overrides the FIPS county. For type 4 a row is kept
                        ' only when both FIPS and name match, and the guard counts a row missing
                        ' both once, not twice.
                        If cntCounty IsNot Nothing Then
                            eachEligible.CountyID = cntCounty.ID
                            eachEligible.CountyFipsCode = cntCounty.FIPSCode
                        Else
                            ' Keeps the FIPS county ID when only the name lookup failed.
                            If fipsCounty Is Nothing Then eachEligible.CountyID = Nothing
                            If PotentialEligibleTypeID = 4 Then
                                If Not flag Then recCount += 1
                                flag = True
                            End If
                        End If

                        ' A ZIP match sets ZipCodeID; a ZIP+4 match below then overwrites it with
                        ' that record's ID.
                        eachEligible.ZipCodeID = Nothing
                        If zc IsNot Nothing Then
                            eachEligible.ZipCodeID = zc.ID
                        Else
                            eachEligible.ZipCodeID = Nothing
                            If PotentialEligibleTypeID = 5 Then
                                flag = True
                                recCount += 1
                            End If
                        End If

                        If zcv4 IsNot Nothing Then
                            eachEligible.ZipCodeID = zcv4.ID
                            ' Stores the padded code without its hyphen, e.g. "012345678".
                            eachEligible.ZipCodePlus4 = bodyrow(6).Replace("-", "")
                        ElseIf zcv4 Is Nothing AndAlso PotentialEligibleTypeID = 6 Then
                            flag = True
                            recCount += 1
                        End If

                        ' Convert.ToDecimal uses the current culture and throws on non-numeric
                        ' text. For type 8 the guard keeps a row that already missed its FIPS code
                        ' from being counted twice.
                        If censustract IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(censustract) Then
                            eachEligible.CensusTract = Convert.ToDecimal(censustract)
                        Else
                            eachEligible.CensusTract = Nothing
                            If PotentialEligibleTypeID = 8 Then
                                If Not flag Then recCount += 1
                                flag = True
                            End If
                        End If
                        If zcta IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(zcta) Then
                            eachEligible.ZCTA = zcta
                        Else
                            eachEligible.ZCTA = Nothing
                            If PotentialEligibleTypeID = 7 Then
                                flag = True
                                recCount += 1
                            End If
                        End If
                        ' TryParse leaves 0 on failure, so blank, "abc" or "0" all stop the whole
                        ' file with the missing-count message, even on a row that would have been
                        ' excluded as unmatched.
                        Dim cntCount As Integer = 0
                        Integer.TryParse(count, cntCount)
                        eachEligible.Count = cntCount
                        If eachEligible.Count = 0 Then
                            ErrorMessage = "Missing Unit Population count value (s). "
                            If reader IsNot Nothing Then
                                reader.Close()
                                reader = Nothing
                            End If
                            Return False
                        End If
                        If wictype IsNot Nothing Then
                            eachEligible.WICCategoryID = wictype
                        Else
                            eachEligible.WICCategoryID = Nothing
                        End If

                        ' Unflagged rows are kept; flagged rows survive only in recCount.
                        If flag = False Then
                            potentialEligibleDetails.Add(eachEligible)
                        End If
                    Else
                        ' A single non-blank field is the trailer, converted implicitly to
                        ' Integer. It must equal kept plus unmatched rows, so 98 kept and 2
                        ' unmatched need a trailer of 100.
                        If bodyrow.Length = 1 AndAlso Not String.IsNullOrWhiteSpace(lineBody) Then
                            Dim TrailerCount As Integer = bodyrow(0)
                            If (TrailerCount <> potentialEligibleDetails.Count + recCount) Then
                                ErrorMessage = $"Error importing Potential Eligible Data.  Expected {bodyrow(0)} records, received {potentialEligibleDetails.Count}. "
                                If reader IsNot Nothing Then
                                    reader.Close()
                                    reader = Nothing
                                End If
                                Return False
                            End If
                        Else
                            ' A blank line, including an empty last line, gives the
                            ' missing-trailer message; a line with two to nine fields gives the
                            ' fewer-values message.
                            If String.IsNullOrWhiteSpace(lineBody) Then
                                ErrorMessage = "Missing Trailer value. "
                            Else
                                ErrorMessage = "Potential eligible population record has fewer than expected values. "
                            End If
                            If reader IsNot Nothing Then
                                reader.Close()
                                reader = Nothing
                            End If
                            Return False
                        End If
                    End If

                End While

                ' The kept rows are attached just before Save, which sends the whole object with
                ' its details to the data service.
                Me.PotentialEligibleDetail = potentialEligibleDetails
                'Save records
                Me.ID = Save()

                ' The unmatched count is reported through ErrorMessage even when the save
                ' succeeds, so callers must test the return value rather than whether a message is
                ' set.
                If recCount > 0 Then
                    ErrorMessage = $"{recCount} record(s) not matched to location type: {potenitalEligibleType} . "
                End If

                If reader IsNot Nothing Then
                    reader.Close()
                    reader = Nothing
                End If

                ' Success means the data service returned a nonzero ID.
                Return If(Me.ID = 0, False, True)

            Else
                ' Reached when the header does not have exactly five fields, which includes an
                ' empty file.
                ErrorMessage = "Either the file is empty or the header row has more than expected values. "
                If reader IsNot Nothing Then
                    reader.Close()
                    reader = Nothing
                End If
                Return False
            End If
            Finally
                If reader IsNot Nothing Then
                    reader.Close()
                    reader = Nothing
                End If
            End Try

        Else
            ' Only the extension decides this branch; the file is not opened.
            ErrorMessage = "Uploaded file format is invalid. "
            If reader IsNot Nothing Then
                reader.Close()
                reader = Nothing
            End If
            Return False
        End If

    End Function

    ''' <summary>
    ''' Save Potential Eligible Population file
    ''' </summary>
    ''' <param name="deleteDetailIDs"></param>
    ''' <returns>ID of the saved record</returns>
    ''' <remarks>caller should also handle unexpected exceptions</remarks>
    Public Function Save(Optional deleteDetailIDs As List(Of Integer) = Nothing) As Integer
        ' Forwards this instance and the optional detail IDs; the returned ID is stored on the
        ' instance and returned, and ProcessPotentialEligibleData treats 0 as failure.
        Me.ID = DataServicesFactory.GetFinanceDataService().SaveOrUpdatePotentialEligible(Me, deleteDetailIDs)
        Return Me.ID
    End Function

    ''' <summary>
    ''' Check if PE data set has already been uploaded
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <param name="estimateddate"></param>
    ''' <param name="RepresentedYear"></param>
    ''' <param name="Description"></param>
    ''' <param name="UnitType"></param>
    Private Function IsPotentialEligibleFileDuplicate(Name As String, estimateddate As Date, RepresentedYear As Integer, Description As String, UnitType As Integer) As Boolean
        ' Passes all five header values to the data service, which alone decides what counts as a
        ' duplicate.
        Return DataServicesFactory.GetFinanceDataService().IsPotentialEligibleFileDuplicate(Name, estimateddate, RepresentedYear, Description, UnitType)
    End Function

End Class
