' Supplies a "<V_FOOD_ITEMS>" token that lists the food items of one vendor price survey, each
' with its category, subcategory, description, unit of measure, package size and UPC code. The
' constructor decides which survey to use. When no usable ID is passed, it asks
' PriceSurvey.GetPriceSurveyID for one. PopulateExtendedValues then loads that survey and formats
' each item into the text.
Imports System
Imports Tormevo.Utility
Imports System.Text

Public Class PriceSurveyRejectDataDictionary
    Inherits CommonDataDictionary

    Protected m_VendorPriceSurveyID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the PriceSurveyRejectDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer,
        ByVal VendorPriceSurveyID As Integer?)
        ' The choice of survey is made once, at construction, so later changes to the vendor's
        ' surveys are not picked up.
        MyBase.New(VendorID)

        ' if no initial VendorPriceSurveyID, set to most recent
        If VendorPriceSurveyID.IsEmpty Then
            m_VendorPriceSurveyID = PriceSurvey.GetPriceSurveyID(VendorID, Nothing)
        Else
            m_VendorPriceSurveyID = VendorPriceSurveyID
        End If

    End Sub


    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))
        ' special fields for the price survey, such as the foot items

        Dim survey As New PriceSurvey

        ' When no survey ID could be found, GetValueOrDefault passes 0 to the lookup.
        survey = PriceSurvey.GetPriceSurvey(m_VendorPriceSurveyID.GetValueOrDefault(0))

        'get the foot items and format them for the email

        Dim fitems As New StringBuilder

        fitems.Append("Food Items:").AppendLine()

        ' Each item block starts with a blank line, and every field is written only when it is
        ' present.
        For Each pui As PriceSurveyUpc In survey.PriceSurveyUpcs

            fitems.AppendLine()

            If pui.UPC.FoodSubcategory.FoodCategory IsNot Nothing Then
                fitems.Append("Category:" & pui.UPC.FoodSubcategory.FoodCategory.Description).AppendLine()
            End If

            If pui.UPC.FoodSubcategory.Description IsNot Nothing Then
                fitems.Append("Subcategory:" & pui.UPC.FoodSubcategory.Description).AppendLine()
            End If

            If pui.UPC.Description IsNot Nothing Then
                fitems.Append(vbTab & "Description:" & pui.UPC.Description).AppendLine()
            End If

            If pui.UPC.ctUnitOfMeasureID.HasValue Then
                ' The unit of measure is written as its numeric ID, not as a name.
                fitems.Append(vbTab & "Standard Unit of Measure:" & pui.UPC.ctUnitOfMeasureID.Value).AppendLine()
            End If

            If pui.UPC.PackageSize.HasValue Then
                fitems.Append(vbTab & "Package Size:" & pui.UPC.PackageSize.Value).AppendLine()
            End If

            If pui.UPC.Code IsNot Nothing Then
                fitems.Append(vbTab & "UPC" & pui.UPC.Code).AppendLine()
            End If

        Next pui


        Dictionary.Add("<V_FOOD_ITEMS>", fitems.ToString)

    End Sub

End Class
