
''' <summary>Communication queue templates, comments, survey lists, alerts, news and outreach.</summary>
Public Class CommunicationTests

    ''' <summary>
    ''' Registers fixtures with the in-memory data service, so lookups made inside the model code,
    ''' such as the type and template searches of GetCommunicationTemplate, can find them.
    ''' </summary>
    Private Shared Sub Keep(ParamArray items As Object())
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>
    ''' Sets only the fields the template search matches on; status stays Nothing unless given, so
    ''' only the last fixture carries an appointment status.
    ''' </summary>
    Private Shared Function Template(typeID As Integer, clinicID As Integer, enumID As Integer, method As CommunicationDeliveryMethod, Optional status As Integer? = Nothing) As CommunicationTemplate
        Return New CommunicationTemplate With {.CommunicationTypeID = typeID, .ClinicID = clinicID, .TemplateEnumID = enumID, .ctCommunicationDeliveryMethodID = method, .ctAppointmentStatusID = status}
    End Function


    ' clinic-level templates (TemplateManagerID 3) for communication type 9401 at clinic 9402
    Private Shared ReadOnly m_Templates As CommunicationTemplate() = MakeTemplates()

    ''' <summary>
    ''' Runs once, through the shared field initializer, so every test shares these four instances;
    ''' Assert.Same passes only for these exact objects.
    ''' </summary>
    Private Shared Function MakeTemplates() As CommunicationTemplate()
        ' The tests rely on this order: 0 is Print and 1 is Text for enum 77, 2 is E_mail for enum
        ' 78, and 3 belongs to type 9406 with appointment status 4.
        Dim all = {Template(9401, 9402, 77, CommunicationDeliveryMethod.Print), Template(9401, 9402, 77, CommunicationDeliveryMethod.Text),
                   Template(9401, 9402, 78, CommunicationDeliveryMethod.E_mail), Template(9406, 9402, 0, CommunicationDeliveryMethod.E_mail, 4)}
        ' Types 9401 and 9406 get owner 3, but 9403 gets owner 7, which the rejection test relies
        ' on.
        Keep(New CommunicationType With {.ID = 9401, .TemplateManagerID = 3}, New CommunicationType With {.ID = 9403, .TemplateManagerID = 7}, New CommunicationType With {.ID = 9406, .TemplateManagerID = 3})
        Keep(all.Cast(Of Object).ToArray())
        Return all
    End Function

    <Fact>
    Public Sub AFamilyEntryTakesTheTemplateForItsMethodElseAnyMethod()
        ' Reading the field makes sure the fixtures are stored before the queue searches them.
        Dim t = m_Templates
        Dim q As New CommunicationQueue With {.CommunicationTypeID = 9401, .TemplateEnumID = 77, .ClinicID = 9402}
        ' Both queries need enum 77, so the enum-78 e-mail template never qualifies. Argument 5
        ' yields the Text template. Argument 2 yields index 0, the first enum-77 entry, which is
        ' the any-method case.
        Assert.Same(t(1), q.GetCommunicationTemplate(5))
        Assert.Same(t(0), q.GetCommunicationTemplate(2))
    End Sub

    <Fact>
    Public Sub AnAppointmentEntryTakesTheTemplateForTheAppointmentStatus()
        Dim t = m_Templates
        ' no family: template type 6 means e-mail; template type 3 means appointment status 4
        Dim q As New CommunicationQueue With {.CommunicationTypeID = 1, .TemplateEnumID = 9406, .ClinicID = 9402, .AppointmentID = 5, .ctCommunicationTemplateTypeID = 3}
        ' The entry's own type 1 is not a kept type. Template 3 is still expected: its
        ' communication type equals this entry's TemplateEnumID 9406, and its status 4 is what
        ' template type 3 maps to in the theory below.
        Assert.Same(t(3), q.GetCommunicationTemplate(2))
        Dim noTemplate As New CommunicationQueue With {.TemplateEnumID = 9406, .ClinicID = 9402, .AppointmentID = 5, .ctCommunicationTemplateTypeID = 4}
        ' Template type 4 maps to status 3, and the only 9406 template has status 4, so the result
        ' is Nothing.
        Assert.Null(noTemplate.GetCommunicationTemplate(2))
    End Sub

    <Fact>
    Public Sub ATypeWithoutAKnownTemplateOwnerIsRejected()
        Dim unused = m_Templates
        Dim q As New CommunicationQueue With {.CommunicationTypeID = 9403, .ClinicID = 9402}
        ' Owner 7 makes the search throw ArgumentException instead of returning Nothing.
        Assert.Throws(Of ArgumentException)(Function() q.GetCommunicationTemplate(1))
    End Sub

    <Theory>
    <InlineData(3, 4)>
    <InlineData(4, 3)>
    <InlineData(6, 6)>
    Public Sub TemplateTypesThreeAndFourSwapAppointmentStatus(templateType As Integer, status As Integer)
        ' Types 3 and 4 exchange their numbers, and any other type, such as 6, comes back
        ' unchanged.
        Assert.Equal(status, CommunicationQueue.GetAppointmentStatusFromTemplateTypeID(templateType))
    End Sub

    <Fact>
    Public Sub WithoutAFamilyTheContactMethodIsPrintOrEmailForTypeSix()
        ' With no family the result is 1, and setting the template type to 6 alone changes it to
        ' 2.
        Assert.Equal(1, New CommunicationQueue().GetPreferredMethodOfContact())
        Assert.Equal(2, New CommunicationQueue With {.ctCommunicationTemplateTypeID = 6}.GetPreferredMethodOfContact())
    End Sub

    <Fact>
    Public Sub AQueueEntryCanBeSavedFoundAndDeletedByID()
        Dim q As New CommunicationQueue With {.CommunicationTypeID = 9404, .ClinicID = 9405}
        ' Saving assigns a non-zero ID, and the lookup returns the saved instance itself.
        Assert.True(CommunicationQueue.AddOrUpdateToCommunicationQueue(q))
        Assert.NotEqual(0, q.ID)
        Assert.Same(q, CommunicationQueue.GetCommunicationQueueByID(q.ID))
        Assert.True(CommunicationQueue.DeleteFamilyCommunicationByID(q.ID))
        Assert.Null(CommunicationQueue.GetCommunicationQueueByID(q.ID))
        ' A second delete of the same ID reports False rather than throwing.
        Assert.False(CommunicationQueue.DeleteFamilyCommunicationByID(q.ID))
        ' An entry with only an IndividualID yields an empty string, not Nothing.
        Assert.Equal("", New CommunicationQueue With {.IndividualID = 3}.GetEmailAddress())
    End Sub

    <Fact>
    Public Sub PlainTextIsWrappedInAFlowDocumentAndReadBack()
        Dim c As New Comment With {.Content = "a < b"}
        Assert.Equal("a < b", c.PlainText)
        ' Wrapping escapes the text for XML, so the less-than sign becomes an entity inside a
        ' Paragraph inside a FlowDocument.
        c.WrapContentWithFlowDocument()
        Assert.StartsWith("<FlowDocument", c.Content)
        Assert.Contains(">a &lt; b</Paragraph></FlowDocument>", c.Content)
        ' Reading it back decodes the entity, and each paragraph end adds a CrLf.
        Assert.Equal("a < b" & vbCrLf, c.PlainText)
        ' What remains is the bare Paragraph, which PlainText still parses.
        c.SetContentWithoutFlowDocument()
        Assert.StartsWith("<Paragraph", c.Content)
        Assert.Equal("a < b" & vbCrLf, c.PlainText)
    End Sub

    <Fact>
    Public Sub ParagraphsAndLineBreaksBecomeLines()
        Dim c As New Comment
        Dim xaml = "<Paragraph xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation"">one<LineBreak/>two</Paragraph><Paragraph xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation""><Run Text=""three""/></Paragraph>"
        ' Each LineBreak and each paragraph end becomes a CrLf, and a Run contributes its Text
        ' attribute, so three pieces give three terminated lines.
        Assert.Equal("one" & vbCrLf & "two" & vbCrLf & "three" & vbCrLf, c.GetPlainTextFromFlowDocument(xaml))
        ' Empty markup gives Nothing, not an empty string.
        Assert.Null(c.GetPlainTextFromFlowDocument(""))
    End Sub

    <Fact>
    Public Sub AThreadShowsTheNewestActiveVersionOfEachComment()
        Dim thread As New CommentThread
        ' Saving the new thread returns its ID and also stores that ID on the thread.
        Dim id = thread.AddOrUpdateCommentThread()
        Assert.NotEqual(0, id)
        Assert.Equal(id, thread.ID)
        ' Versions of one comment share a tracking ID. A has two active versions two days apart.
        ' B's only version is inactive although it is the newest of all. C has one active version.
        Dim d = New Date(2026, 1, 10)
        Dim v1 As New Comment With {.CommentThreadID = id, .CommentTrackingID = "H10-A", .CommentDate = d, .IsActive = True, .Content = "first"}
        Dim v2 As New Comment With {.CommentThreadID = id, .CommentTrackingID = "H10-A", .CommentDate = d.AddDays(2), .IsActive = True, .Content = "second"}
        Dim gone As New Comment With {.CommentThreadID = id, .CommentTrackingID = "H10-B", .CommentDate = d.AddDays(5), .IsActive = False, .Content = "gone"}
        Dim other As New Comment With {.CommentThreadID = id, .CommentTrackingID = "H10-C", .CommentDate = d.AddDays(1), .IsActive = True, .Content = "other"}
        Assert.True(thread.AddOrUpdateComments(New List(Of Comment) From {v1, v2, gone, other}, True))
        ' Comments keeps the newest active version per tracking ID, so A shows its second version,
        ' B disappears, and A comes before C.
        Assert.Equal({"second", "other"}, thread.Comments.Select(Function(c) c.Content).ToArray())
        ' RawComments keeps all four, including superseded and inactive versions.
        Assert.Equal(4, thread.RawComments.Count)
        ' DisplayComment ignores B even though B is the newest by date.
        Assert.Equal("second", thread.DisplayComment)
    End Sub

    <Fact>
    Public Sub AnAlertNamesItsPerson()
        Dim person As New Woman With {.FirstName = "Ann", .MiddleName = "M", .LastName = "Alertson"}
        Keep(person)
        ' The name joins the first name, the middle name followed by a period, and the last name,
        ' separated by single spaces.
        Assert.Equal("Ann M. Alertson", New AlertFamily With {.IndividualID = person.ID}.GetIndividualName())
        Assert.Equal(String.Empty, New AlertFamily().GetIndividualName())
    End Sub

    <Fact>
    Public Sub SavedNewsGetsItsIDAndIsFoundByIt()
        Dim n As New News
        n.Save()
        Assert.NotEqual(0, n.ID)
        Assert.Same(n, News.GetNewsbyId(n.ID))
    End Sub

    <Fact>
    Public Sub ARandomSampleNeverPicksAPersonTwice()
        ' The shared last-name prefix lets the queries filter out rows that other tests kept.
        Dim people = Enumerable.Range(1, 10).Select(Function(i) New SurveyDistributionList With {.LastName = "H15-" & i}).ToArray()
        Keep(people.Cast(Of Object).ToArray())
        Dim all = SurveyDistributionList.GetSurveyDistributionList("Vendor", False, New SampleLevel With {.Name = "State"}, 1, True, Nothing).Where(Function(p) p.LastName.StartsWith("H15-")).ToList()
        Assert.Equal(10, all.Count)
        Dim sample = SurveyDistributionList.GetSurveyDistributionList("Vendor", False, New SampleLevel With {.Name = "State"}, 1, False, 100).Where(Function(p) p.LastName.StartsWith("H15-")).ToList()
        Assert.Equal(10, sample.Count)
        ' With the all flag False and 100 percent, all ten come back, and a distinct count equal
        ' to ten shows no row repeats.
        Assert.Equal(10, sample.Distinct().Count())
        Dim half = SurveyDistributionList.GetSurveyDistributionList("Vendor", False, New SampleLevel With {.Name = "State"}, 1, False, 50).Where(Function(p) p.LastName.StartsWith("H15-")).ToList()
        ' At 50 percent, half of the ten, five distinct rows, are expected.
        Assert.Equal(5, half.Distinct().Count())
    End Sub

    <Fact>
    Public Sub AnUnknownAudienceIsRejected()
        Assert.Throws(Of ArgumentException)(Function() SurveyDistributionList.GetSurveyDistributionList("Pets", False, New SampleLevel With {.Name = "State"}, 1, True, Nothing))
    End Sub

    <Fact>
    Public Sub AnOutreachOrganizationIsSavedWithItsContactsAndFoundByID()
        Dim org As New OutreachOrganization With {.Name = "H16 Food Pantry"}
        Dim contact As New OutreachOrganizationContactPerson
        ' The insert returns the organization it was called on and gives it a non-zero ID, and the
        ' lookup by that ID returns the same instance.
        Dim saved = org.InsertOrUpdateOutreachOrganization(New List(Of OutreachOrganizationContactPerson) From {contact}, Nothing, Nothing, Nothing, Nothing)
        Assert.Same(org, saved)
        Assert.NotEqual(0, org.ID)
        Assert.Same(org, OutreachOrganization.GetOutreachOrganizationByID(org.ID))
    End Sub

    <Fact>
    Public Sub ALocationAddedToACampaignPointsBackAtIt()
        Dim campaign As New OutreachCampaign
        Dim location As New OutreachCampaignToLocation
        ' Adding to the collection sets the location's back-reference, and removing it resets that
        ' reference to Nothing.
        campaign.OutreachCampaignToLocations.Add(location)
        Assert.Same(campaign, location.OutreachCampaign)
        campaign.OutreachCampaignToLocations.Remove(location)
        Assert.Null(location.OutreachCampaign)
    End Sub

    ''' <summary>
    ''' Subclassed only to reach the protected PopulateExtendedValues; 0 is passed as the first base
    ''' argument.
    ''' </summary>
    Private Class RejectLetter
        Inherits PriceSurveyRejectDataDictionary
        Public Sub New(surveyID As Integer)
            MyBase.New(0, surveyID)
        End Sub
        Public Sub Fill(d As IDictionary(Of String, String))
            PopulateExtendedValues(d)
        End Sub
    End Class

    <Fact>
    Public Sub ARejectedSurveyLetterListsEachFoodItem()
        Dim survey As New PriceSurvey
        survey.PriceSurveyUpcs.Add(New PriceSurveyUpc With {.UPC = New UPC With {.FoodSubcategory = New FoodSubcategory With {.Description = "Whole milk"}, .Description = "Milk 1 gal", .Code = "0123"}})
        Keep(survey)
        Dim d As New Dictionary(Of String, String)
        ' The letter receives only the survey's ID, so the survey must be kept before the letter
        ' is built.
        Call New RejectLetter(survey.ID).Fill(d)
        Dim items = d("<V_FOOD_ITEMS>")
        Assert.StartsWith("Food Items:", items)
        ' Each item gives its subcategory, then a new line, a tab and its description.
        Assert.Contains("Subcategory:Whole milk" & Environment.NewLine & vbTab & "Description:Milk 1 gal", items)
        ' The code follows "UPC" with no separator.
        Assert.Contains(vbTab & "UPC0123", items)
    End Sub

End Class
