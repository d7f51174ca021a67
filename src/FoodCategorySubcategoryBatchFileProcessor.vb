' Builds the category/subcategory batch file, message type 9400. It joins food categories to their
' subcategories, keeps subcategories active now or in the future, and cleans and length-limits
' each pair into one BatchData row. It then writes the header with the next sequence number and
' the row count. The constructor fixes the file name, process ID and batch group that GenerateFile
' and the sequence counter rely on. The outcome is reported through IsSuccessful, RecordCount,
' BatchProcessError and InnerException.
Option Strict On

Imports Tormevo.Utilities.Interfaces
Imports System.Text.RegularExpressions

Public Class FoodCategorySubcategoryBatchFileProcessor

    Inherits EbtBatchFileProcessor

    Private Const m_MessageType As String = "9400"

    Protected Overrides ReadOnly Property MessageType As String
        Get
            Return m_MessageType
        End Get
    End Property

#Region "Private Methods"

#End Region

#Region "Public Methods"

    Public Sub New()

        ' The file name timestamp is taken here, at construction. For the ACS Xerox system this
        ' call also turns SecureFTP on.
        Me.FileName = GetFileNameFormat(BatchProcessType.CATSUBCAT)
        Me.BatchProcessID = Lookup.BatchProcessEnum.GenerateEBTFoodCatSubcatBatchFile
        ' BatchGroup selects which stored sequence counter is read below and later advanced by
        ' GenerateFile.
        Me.BatchGroup = BatchProcessType.CATSUBCAT
    End Sub

#End Region

#Region "Overrides"

    Protected Overrides Sub GenerateData()
        Dim RecordCount = 0

        Dim categorySubcategoryBatchFileDataTable As New MIStoEBTBatchFile.CategorySubcategoryBatchFileDataTable

        Dim cats As List(Of FoodCategory) = DataServicesFactory.GetFoodDataService.GetAllFoodCategories().ToList()
        Dim subCats = DataServicesFactory.GetFoodDataService.GetAllFoodSubcategories()

        ' The inner join drops categories without subcategories and subcategories whose category
        ' ID matches no category. The filter then keeps only subcategories active now or in the
        ' future.
        Dim combinedCatSubCat = (From _FC In cats
                                 Join _FSC In subCats
                                 On _FC.ID Equals _FSC.FoodCategoryID).Where(Function(a) a._FSC.IsActiveNowOrInTheFuture).ToList()


        ' ToList returns a list, so an empty join result is what leads to the NODATAFOUND branch.
        If Not (combinedCatSubCat Is Nothing) AndAlso (combinedCatSubCat.Count <> 0) Then

            Try

                ' The header number is one past the stored counter, for example 41 gives 42 and 0
                ' gives 1. The counter only advances after a successful send, so a resend after a
                ' failure reuses the same number.
                Dim seq = BatchProcessFileCount.GetBatchProcessFileCount(BatchGroup, SystemConfiguration.Current.WICEBTSystemID)
                Dim SeqNumber As Int32

                If seq = 0 Then
                    SeqNumber = 1
                Else
                    SeqNumber = seq + 1
                End If

                ' Any exception in this loop, such as a code or description that is Nothing,
                ' abandons the whole file through the catch below.
                For Each _element In combinedCatSubCat
                    Dim CategoryCodeString As String = Nothing

                    ' The trimmed category code is cut to its first two characters, so "123"
                    ' becomes "12".
                    If _element._FC.CategoryCode.Trim().Length > 2 Then
                        CategoryCodeString = _element._FC.CategoryCode.Trim().Substring(0, 2)
                    Else
                        CategoryCodeString = _element._FC.CategoryCode.Trim()
                    End If

                    ' Suppress if Category Code equals 99
                    If CategoryCodeString = "99" AndAlso SystemConfiguration.Current.SuppressEBTTransmissionOfFoodCategoryCode99 Then
                        ' Suppressed rows are neither added nor counted in RecordCount.
                        Continue For
                    End If

                    Dim CategoryDescriptionString As String = _element._FC.Description.Trim()
                    ' Each run of characters other than letters, digits, hyphen, percent, period,
                    ' slash and dollar becomes one space, so "Milk & Eggs" becomes "Milk Eggs".
                    ' The 50-character cap applies to the cleaned text.
                    CategoryDescriptionString = Regex.Replace(CategoryDescriptionString, "[^A-Za-z-%0-9./$]+", " ")

                    If CategoryDescriptionString.Length > 50 Then
                        CategoryDescriptionString = CategoryDescriptionString.Substring(0, 50)
                    End If

                    ' Shorten category description to 20 characters
                    Dim category_short_length As string = _element._FC.Description.Trim()
                    ' Same cleaning as the long description, but capped at 20 characters.
                    category_short_length = Regex.Replace(category_short_length, "[^A-Za-z-%0-9./$]+", " ")
                    If category_short_length.Length > 20 Then
                        category_short_length = category_short_length.Substring(0, 20)
                    End If

                    Dim SubcategoryCodeString As String

                    ' Subcategory codes are cut to their first three trimmed characters.
                    If _element._FSC.SubcategoryCode.Trim().Length > 3 Then
                        SubcategoryCodeString = _element._FSC.SubcategoryCode.Trim().Substring(0, 3)
                    Else
                        SubcategoryCodeString = _element._FSC.SubcategoryCode.Trim()
                    End If

                    Dim SubcategoryDescriptionString As String = _element._FSC.Description.Trim()
                    SubcategoryDescriptionString = Regex.Replace(SubcategoryDescriptionString, "[^A-Za-z-%0-9./$]+", " ")

                    If SubcategoryDescriptionString.Length > 50 Then
                        SubcategoryDescriptionString = SubcategoryDescriptionString.Substring(0, 50)
                    End If

                    ' subcategory descriptions shouldn't be lower case, but we will allow null for now, since db descriptions are messed up!
                    Dim shortSubcategoryDescriptionString As String = _element._FSC.ShortenedDescription.Trim()
                    ' A shortened description stored as the text "NULL", in any case, falls back
                    ' to the full description. That description is not trimmed, so any leading or
                    ' trailing whitespace turns into a single space after cleaning.
                    If shortSubcategoryDescriptionString.ToUpperInvariant = "NULL" Then
                        shortSubcategoryDescriptionString = _element._FSC.Description
                    End If
                    shortSubcategoryDescriptionString = Regex.Replace(shortSubcategoryDescriptionString, "[^A-Za-z-%0-9./$]+", " ")
                    If shortSubcategoryDescriptionString.Length > 20 Then
                        shortSubcategoryDescriptionString = shortSubcategoryDescriptionString.Substring(0, 20)
                    End If

                    Dim UnitOfMeasureString As String = Nothing
                    ' In abbreviation mode the unit is capped at 3 characters. Otherwise Virginia
                    ' uses its own lookup and other states use the category-code lookup, capped at
                    ' 6. A Nothing unit is passed to the row as is.
                    If SystemConfiguration.Current.TransmitEBTUnitOfMeasureAbbreviation Then
                        UnitOfMeasureString = _element._FSC.GetAbbreviatedUnitOfMeasure
                    Else
                        Select Case SystemConfiguration.Current.EBTStateFIPSCode
                            Case StateFIPSCodeEnum.Virginia
                                UnitOfMeasureString = _element._FSC.GetUnitOfMeasureByCategoryCodeForPrirerelCatSubcatFile
                            Case Else
                                UnitOfMeasureString = _element._FSC.GetUnitOfMeasureByCategoryCode
                        End Select
                    End If
                    If UnitOfMeasureString IsNot Nothing Then
                        UnitOfMeasureString = Regex.Replace(UnitOfMeasureString, "[^A-Za-z-%0-9./$]+", " ")
                        If SystemConfiguration.Current.TransmitEBTUnitOfMeasureAbbreviation Then
                            If UnitOfMeasureString.Length > 3 Then
                                UnitOfMeasureString = UnitOfMeasureString.Substring(0, 3)
                            End If
                        Else
                            If UnitOfMeasureString.Length > 6 Then
                                UnitOfMeasureString = UnitOfMeasureString.Substring(0, 6)
                            End If
                        End If
                    End If

                    Dim timeFrameReturned = _element._FSC.GetCurrentOrFutureTimeframe()
                    Dim StartDateString As String
                    Dim EndDateString As String
                    ' When a subcategory has no current or future timeframe it gets the fixed
                    ' default start and end dates. An open-ended timeframe gets only the default
                    ' end date.
                    If timeFrameReturned Is Nothing Then
                        StartDateString = "2010-01-01"
                        EndDateString = "2099-12-31"
                    Else
                        ' We no longer send the time along with the dates. Documents from the state systems indicate only "yyyy-MM-dd" is used.
                        StartDateString = timeFrameReturned.StartDate.ToString("yyyy-MM-dd")
                        If timeFrameReturned.EndDate.HasValue Then
                            EndDateString = timeFrameReturned.EndDate.ToString("yyyy-MM-dd")
                        Else
                            EndDateString = "2099-12-31"
                        End If
                    End If

                    ' The row goes into BatchData's table, not the local table created above, with
                    ' values in the column order the file expects.
                    Me.BatchData.CategorySubcategoryBatchFile.AddCategorySubcategoryBatchFileRow(CategoryCodeString,
                                                                                        CategoryDescriptionString,
                                                                                        category_short_length,
                                                                                        SubcategoryCodeString,
                                                                                        SubcategoryDescriptionString,
                                                                                        shortSubcategoryDescriptionString,
                                                                                        UnitOfMeasureString,
                                                                                        StartDateString,
                                                                                        EndDateString)
                    ' Counts only rows actually added, and this count becomes both the header
                    ' record count and the logged RecordCount.
                    RecordCount = RecordCount + 1

                Next

                ' The header timestamp is taken after the loop, separately from the file name
                ' timestamp set in the constructor.
                Dim EffectiveDate As DateTime = TormevoDateTime.Now


                Call GenerateHeader(SystemConfiguration.Current.WICEBTSystemID, m_MessageType, SystemConfiguration.Current.MessageVersion _
                               , SystemConfiguration.Current.EBTStateAgencyID, SystemConfiguration.Current.WICMISSystemID, EffectiveDate, SeqNumber, RecordCount)

                Me.RecordCount = RecordCount

                Me.IsSuccessful = True

            Catch ex As Exception

                ' Rows added before the failure remain in BatchData, but GenerateFile sends
                ' nothing because IsSuccessful is False.
                Me.IsSuccessful = False
                Me.InnerException = ex.ToString()
                Me.BatchProcessError = BatchProcessing.BatchProcessError.CATSUBCATFILEERROR

            End Try

        Else

            ' NODATAFOUND also makes GenerateFile return right after its second log write.
            Me.IsSuccessful = False
            Me.BatchProcessError = BatchProcessing.BatchProcessError.NODATAFOUND
            Me.InnerException = ""

        End If

    End Sub

#End Region


End Class
