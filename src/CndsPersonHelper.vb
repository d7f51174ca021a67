''' <summary>
''' Converts person attributes between display names and short codes in both directions. Ethnicity
''' uses hard-coded Select Case tables, race searches CndsRace.AllCndsRaces, and language searches
''' the in-memory CndsLanguages XML table. CndsPerson.EthnicityName calls GetEthnicityNameFromCode.
''' The directions treat missing input differently: most throw on null or empty input, but
''' GetEthnicityNameFromCode returns an empty string. Unknown values give an empty string for
''' ethnicity, Nothing or the null character for race, and the Other entry for language.
''' </summary>
Public Module CndsPersonHelper
    ''' <summary>
    ''' Uses the same four-two-two digit layout that CndsPerson.DateOfBirth reads by position.
    ''' </summary>
    Public Const CndsDateFormat As String = "yyyyMMdd"

    ''' <summary>
    ''' OtherCode and OtherName are both a real row in CndsLanguages and the fallback that the
    ''' language lookups return when nothing matches.
    ''' </summary>
    Private Const OtherCode As String = "OT"
    Private Const OtherName As String = "Other"
    ''' <summary>
    ''' Each Language element carries a Name and a Code attribute. Lookups compare either attribute
    ''' without regard to case and use SingleOrDefault, so every Name and every Code must stay
    ''' unique, or a lookup throws. Codes are not always the start of the name: French is FC and
    ''' French Creole is FR. Names match only as stored, apart from case.
    ''' </summary>
    Private ReadOnly CndsLanguages As New XElement("Languages",
                                    New XElement("Language",
                                                 New XAttribute("Name", "English"),
                                                 New XAttribute("Code", "EN")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Spanish"),
                                                 New XAttribute("Code", "SP")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Arabic"),
                                                 New XAttribute("Code", "AR")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Cambodian"),
                                                 New XAttribute("Code", "CA")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Chinese"),
                                                 New XAttribute("Code", "CH")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "French"),
                                                 New XAttribute("Code", "FC")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "French Creole"),
                                                 New XAttribute("Code", "FR")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "German"),
                                                 New XAttribute("Code", "GE")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Greek"),
                                                 New XAttribute("Code", "GR")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Gujarati"),
                                                 New XAttribute("Code", "GU")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Hindi"),
                                                 New XAttribute("Code", "HI")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Hmong"),
                                                 New XAttribute("Code", "HM")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Hungarian"),
                                                 New XAttribute("Code", "HU")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Italian"),
                                                 New XAttribute("Code", "IT")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Japanese"),
                                                 New XAttribute("Code", "JA")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Korean"),
                                                 New XAttribute("Code", "KO")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Laotian"),
                                                 New XAttribute("Code", "LA")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Miao"),
                                                 New XAttribute("Code", "MI")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Mon-Khmer"),
                                                 New XAttribute("Code", "MK")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Persian"),
                                                 New XAttribute("Code", "PE")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Polish"),
                                                 New XAttribute("Code", "PO")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Portugese"),
                                                 New XAttribute("Code", "PG")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Portugese Creole"),
                                                 New XAttribute("Code", "PC")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Russian"),
                                                 New XAttribute("Code", "RU")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Serbo-Croatian"),
                                                 New XAttribute("Code", "SC")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Tagalong"),
                                                 New XAttribute("Code", "TA")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Thai"),
                                                 New XAttribute("Code", "TH")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Urdu"),
                                                 New XAttribute("Code", "UR")
                                        ),
                                    New XElement("Language",
                                                 New XAttribute("Name", "Vietnamese"),
                                                 New XAttribute("Code", "VI")
                                        ),
                                    New XElement("Language",
                                        New XAttribute("Name", OtherName),
                                        New XAttribute("Code", OtherCode)
                                        )
                                    )

    ''' <summary>
    ''' Trims and lowercases the name before matching, so "  HISPANIC " becomes "hispanic" and gives
    ''' "H". Two spellings each map to H and to N. A name that matches nothing gives an empty string
    ''' instead of an error, but a null or empty argument throws. The names that
    ''' GetEthnicityNameFromCode returns all map back to their own codes.
    ''' </summary>
    Public Function GetEthnicityCodeFromName(ethnicityName As String) As String
        If String.IsNullOrEmpty(ethnicityName) Then
            Throw New ArgumentException("The parameter ethnicityName is required")
        End If
        Select Case ethnicityName.Trim.ToLower
            Case "hispanic or latino (other)", "hispanic"
                Return "H"
            Case "hispanic cuban"
                Return "C"
            Case "hispanic mexican american"
                Return "M"
            Case "hispanic puerto rican"
                Return "P"
            Case "not hispanic/latino", "non-hispanic"
                Return "N"
            Case Else
                ' anything else is bad and should be treated as no value
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Unlike the name-to-code direction, null or empty input gives an empty string, so a person
    ''' with no ethnicity shows a blank name. Matching ignores case ("c" and "C" both give "Hispanic
    ''' Cuban"), but the code is not trimmed, so " h" gives an empty string.
    ''' </summary>
    Public Function GetEthnicityNameFromCode(ethnicityCode As String) As String
        If String.IsNullOrEmpty(ethnicityCode) Then
            Return String.Empty
        End If
        Select Case ethnicityCode.ToLower
            Case "h"
                Return "Hispanic or Latino (Other)"
            Case "c"
                Return "Hispanic Cuban"
            Case "m"
                Return "Hispanic Mexican American"
            Case "p"
                Return "Hispanic Puerto Rican"
            Case "n"
                Return "Not Hispanic/Latino"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Matches RaceName without regard to case and takes the first match. With no match,
    ''' FirstOrDefault on a Char yields the null character (Chr(0)), not an exception.
    ''' </summary>
    Public Function GetRaceCodeForCnds(raceName As String) As Char
        If String.IsNullOrEmpty(raceName) Then
            Throw New ArgumentException("The parameter raceName is required")
        End If
        Dim code As Char = CndsRace.AllCndsRaces.Where(Function(cr) String.Compare(cr.RaceName, raceName, True) = 0).Select(Function(cr) cr.RaceCode).FirstOrDefault
        Return code
    End Function

    Public Function GetRaceNameFromCode(raceCode As Char) As String
        ' For a Char, comparing with Nothing tests for Chr(0). The null character that
        ' GetRaceCodeForCnds returns for an unknown name is therefore rejected here with an
        ' exception.
        If raceCode = Nothing Then
            Throw New ArgumentException("The parameter raceCode is required")
        End If
        ' Char comparison is exact, so a code that differs only in case does not match. An
        ' unmatched code returns Nothing.
        Dim name As String = CndsRace.AllCndsRaces.Where(Function(cr) cr.RaceCode = raceCode).Select(Function(cr) cr.RaceName).FirstOrDefault
        Return name
    End Function

    ''' <summary>
    ''' Matches Name without regard to case, so "spanish" gives "SP". Any name not in the table, for
    ''' example "Klingon", gives "OT" instead of an error. Only null or empty input throws.
    ''' </summary>
    Public Function GetLanguageCodeFromNameForCnds(languageName As String) As String
        If String.IsNullOrEmpty(languageName) Then
            Throw New ArgumentException("The parameter languageName is required")
        End If
        Dim code As String = CndsLanguages.Elements("Language").Where(Function(l) String.Compare(l.Attribute("Name").Value, languageName, True) = 0).Select(Function(l) l.Attribute("Code").Value).SingleOrDefault
        ' If with two arguments returns code unless it is Nothing, which happens only when
        ' SingleOrDefault found no row.
        Return If(code, OtherCode)
    End Function

    ''' <summary>
    ''' Reverse of the name lookup. "fc" gives "French" and "FR" gives "French Creole". A code not
    ''' in the table gives "Other" instead of an error.
    ''' </summary>
    Public Function GetLanguageNameFromCodeForCnds(languageCode As String) As String
        If String.IsNullOrEmpty(languageCode) Then
            Throw New ArgumentException("The parameter languageCode is required")
        End If
        Dim name As String = CndsLanguages.Elements("Language").Where(Function(l) String.Compare(l.Attribute("Code").Value, languageCode, True) = 0).Select(Function(l) l.Attribute("Name").Value).SingleOrDefault
        Return If(name, OtherName)
    End Function
End Module
