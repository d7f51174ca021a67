Public Class SurveyDistributionList : Inherits ModelBase

    Public Property CorporateParent As String

    Public Property VendorName As String

    Public Property VendorID As Integer

    Public Property LocalAgency As String

    Public Property FirstName As String

    Public Property MI As String

    Public Property LastName As String

    Public Property DateOfBirth As Date

    Public Property Phone As String

    Public Property EmailAddress As String

    Public Property StreetAddress1 As String

    Public Property StreetAddress2 As String

    Public Property City As String

    Public Property State As String

    Public Property ZipCode As String


    Public Shared Function GetSurveyDistributionList(Audience As String, Anonymous As Boolean, SampleLevel As SampleLevel,
                                                     SampleLevelLocationID As Integer, SampleAll As Boolean, SamplePercentage As Integer?) As List(Of SurveyDistributionList)

        Dim DistributionList As New List(Of SurveyDistributionList)

        Select Case Audience

            Case "Participant"

                'Use an interface so the testing framework can mock
                Dim FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()

                'Return the list of Survey Distribution List
                DistributionList = FamilyDataService.GetSurveyDistributionList(SampleLevel.Name, SampleLevelLocationID)

            Case "Vendor"

                'Use an interface so the testing framework can mock
                Dim VendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice()

                'Get a list of Survey Distribution List
                DistributionList = VendorDataService.GetSurveyDistributionList(SampleLevel.Name, SampleLevelLocationID)

            Case "WIC Staff"

                'Use an interface so the testing framework can mock
                Dim SecurityDataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

                'Get a list of Survey Distribution List
                DistributionList = SecurityDataService.GetSurveyDistributionList(SampleLevel.Name, SampleLevelLocationID)

            Case Else

                Throw New ArgumentException(String.Format("The value of '{0}' for [Audience] is not a valid value.", Audience))

        End Select

        'Is this a random sample?
        If SampleAll = False Then

            'Yes, then get a random sample based on Percentage.
            GetRandomSampleDistributionList(SampleLevel.Name, SamplePercentage.Value, DistributionList)

        End If

        'Return the distribution list
        Return DistributionList

    End Function

    Public Shared Function GetSurveyDistributionSystems() As List(Of Lookup.SurveyDistributionSystem)

        Dim SurveyDistributionSystems As New List(Of Lookup.SurveyDistributionSystem)

        'Use an interface so the testing framework can mock
        Dim CommonDataService As ICommonDataService = DataServicesFactory.GetCommonDataservice()

        'Get a list of Survey Distribution System
        SurveyDistributionSystems = CommonDataService.GetSurveyDistribtuionSystems()

        Return SurveyDistributionSystems

    End Function

    Private Shared Sub GetRandomSampleDistributionList(ByVal SampleLevel As String, ByVal Percentage As Integer, ByRef DistributionList As List(Of SurveyDistributionList))

        Dim SamplePercentage As Decimal
        Dim RandomDistributionList As New List(Of SurveyDistributionList)

        'Get a count of the survey distribution list
        Dim intCount As Integer = DistributionList.Count

        'Convert Percentage into its decimal equivalent
        SamplePercentage = Percentage * 0.01D

        'Calculate the number of records to randomly select from the survey distribution list
        Dim intSampleSize As Integer = Convert.ToInt32(Math.Round(intCount * SamplePercentage, 0))

        'Randomly select records from survey distribution list
        Dim Rand As New Random()
        Dim intRandomPosition As Integer
        Dim Remaining As New List(Of SurveyDistributionList)(DistributionList)
        For i As Integer = 1 To intSampleSize
            intRandomPosition = Rand.Next(Remaining.Count)
            RandomDistributionList.Add(Remaining(intRandomPosition))
            Remaining.RemoveAt(intRandomPosition)
        Next

        'The subset is the new sample distribution list
        DistributionList = RandomDistributionList

    End Sub

End Class
