Imports IO = System.IO
Imports System.Text
Imports System.Xml
Imports System.Web
Imports System.Data.Entity

''' <summary>
'''  Process a DailyBenefitActivityBatchFile file
''' </summary>
Public Class DailyBenefitActivityBatchFileProcessor
    Inherits EbtMessageProcessor

    ''' <summary>
    ''' Message type passed to GenerateHeaderRecord on every path through ResponseMessage that
    ''' writes a header record, including the load-failure and no-data exits.
    ''' </summary>
    Private Const m_MessageType As String = "9600"

    ''' <summary>
    ''' Shape of each row returned by the final SELECT of the batch SQL; the property names match
    ''' the RowID, ErrorCode and ReferenceData columns so query results can be read into this type.
    ''' </summary>
    Private Class DailyBenefitActivityResult
        Public Property RowID As Integer
        Public Property ErrorCode As String
        Public Property ReferenceData As String
    End Class

    ''' <summary>
    ''' Collects the parsed XML as pipe-delimited text lines (one F file row, then H header and R
    ''' detail rows keyed by row number) and hands the whole text to one SQL batch that validates
    ''' every row and saves only if no row fails.
    ''' </summary>
    Private Class DailyBenefitActivityBatchFileProcessorRowBuilder

        Public Property Builder As StringBuilder = New StringBuilder()

        ''' <summary>
        ''' Built once per instance when the builder is created, so the codes and the clinic-mapping
        ''' switch are fixed before any rows are added.
        ''' </summary>
        Public Property SQL As String = GetSQL()

        Private Function GetSQL() As String
            ' The SQL turns LF into CR and collapses doubled CRs so both CRLF and bare LF separate
            ' rows, then splits on CR and on '|'. Field 1 of each row is the F/H/R tag, so header
            ' values start at field 2. Each check adds a ranked row to @Errors, and the
            ' EBTBenefitActivity and EBTBenefitActivityDetail inserts run only when @Errors is
            ' empty. The batch always ends by returning the errors ordered by RowID and rank.
            Dim sqlXML = <![CDATA[
DECLARE @EBTTransmitRawClinicID BIT = {0}
DECLARE @InvalidMissingEBTransactionDateandTime VARCHAR(MAX) = '{1}'
DECLARE @InvalidMissingHouseholdIDNumber VARCHAR(MAX) = '{2}'
DECLARE @InvalidMissingUniqueBenefitID VARCHAR(MAX) = '{3}'
DECLARE @InvalidMissingBenefitStartDate VARCHAR(MAX) = '{4}'
DECLARE @InvalidMissingBenefitEndDate VARCHAR(MAX) = '{5}'
DECLARE @InvalidMissingBenefitReasonID VARCHAR(MAX) = '{6}'

DECLARE @InvalidMissingCategoryCode VARCHAR(MAX) = '{7}'
DECLARE @InvalidMissingSubcategoryCode VARCHAR(MAX) = '{8}'
DECLARE @InvalidMissingBenefitQuantity VARCHAR(MAX) = '{9}'

DECLARE @FileData VARCHAR(MAX) = '
{10}
'

SELECT	@FileData = REPLACE(REPLACE(@FileData, CHAR(10), CHAR(13)), CHAR(13) + CHAR(13), CHAR(13))

/* Error table */
DECLARE @Errors TABLE (RowID INT, [Rank] INT, ErrorCode VARCHAR(MAX), ReferenceData VARCHAR(MAX))

/* Populate file header */
DECLARE @FileHeader TABLE (EBTFileID VARCHAR(255), EBTUserID VARCHAR(11), FileID INT, AppUserID INT)

INSERT	@FileHeader (EBTFileID, EBTUserID)
SELECT	EBTFileID = MAX(CASE WHEN C.ID = 2 THEN C.String END),
		EBTUserID = MAX(CASE WHEN C.ID = 3 THEN C.String END)
FROM	dbo.SplitText (@FileData, CHAR(13)) H
		CROSS APPLY dbo.SplitText(H.String, '|') C
WHERE	H.String LIKE 'F|%'
GROUP BY H.ID

UPDATE	@FileHeader
SET		FileID = CAST(EBTFileID AS INT)
WHERE	NOT EBTFileID LIKE '%[^0-9]%'

UPDATE	@FileHeader
SET		AppUserID = U.ID
FROM	@FileHeader F
		JOIN AppUser U ON CAST(U.ID AS VARCHAR(MAX)) = F.EBTUserID

/* Populate benefit header */
DECLARE @BenefitHeader TABLE (
		RowID INT,
		EBTTransactionDateandTime VARCHAR(50), 
		EBTHouseholdID VARCHAR(50), 
		EBTUniqueBenefitID VARCHAR(50),
		EBTCardNumber VARCHAR(50), 
		EBTBenefitStartDate VARCHAR(50), 
		EBTBenefitEndDate VARCHAR(50), 
		EBTBenefitReasonID VARCHAR(50),
		EBTClinicID VARCHAR(50),
		TransactionDateandTime DATETIME,
		FamilyID INT,
		IndividualID INT,
		MockParticipantID INT,
		SerialNumber DECIMAL(20),
		FoodInstrumentID INT,
		EBTVoidID INT,
		FirstUseDate DATE,
		LastUseDate DATE,
		ParticipationDate DATE,
		ParticipationMonthID INT,
		BenefitReasonID INT,
		IsDebit BIT,
		ClinicID INT
)

INSERT	@BenefitHeader (RowID, EBTTransactionDateandTime, EBTHouseholdID, EBTUniqueBenefitID, EBTCardNumber, EBTBenefitStartDate, EBTBenefitEndDate, EBTBenefitReasonID, EBTClinicID)
SELECT	RowID = CAST(MAX(CASE WHEN C.ID = 2 THEN C.String END) AS INT),
		EBTTransactionDateandTime = MAX(CASE WHEN C.ID = 3 THEN C.String END),
		EBTHouseholdID = MAX(CASE WHEN C.ID = 4 THEN C.String END),
		EBTUniqueBenefitID = MAX(CASE WHEN C.ID = 5 THEN C.String END),
		EBTCardNumber = MAX(CASE WHEN C.ID = 6 THEN C.String END),
		EBTBenefitStartDate = MAX(CASE WHEN C.ID = 7 THEN C.String END),
		EBTBenefitEndDate =  MAX(CASE WHEN C.ID = 8 THEN C.String END),
		EBTBenefitReasonID = MAX(CASE WHEN C.ID = 9 THEN C.String END),
		EBTClinicID = MAX(CASE WHEN C.ID = 10 THEN C.String END)		
FROM	dbo.SplitText (@FileData, CHAR(13)) H
		CROSS APPLY dbo.SplitText(H.String, '|') C
WHERE	H.String LIKE 'H|%'
GROUP BY H.ID

/* Clean up benefit header data */
UPDATE	@BenefitHeader
SET		EBTTransactionDateandTime = CASE WHEN LTRIM(RTRIM(EBTTransactionDateandTime)) != '' THEN EBTTransactionDateandTime END,
		EBTHouseholdID = CASE WHEN LTRIM(RTRIM(EBTHouseholdID)) != '' THEN EBTHouseholdID END,
		EBTUniqueBenefitID = CASE WHEN LTRIM(RTRIM(EBTUniqueBenefitID)) != '' THEN EBTUniqueBenefitID END,
		EBTCardNumber = CASE WHEN LTRIM(RTRIM(EBTCardNumber)) != '' THEN EBTCardNumber END,
		EBTBenefitStartDate = CASE WHEN LTRIM(RTRIM(EBTBenefitStartDate)) != '' AND EBTBenefitStartDate != '0001-01-01' THEN EBTBenefitStartDate END,
		EBTBenefitEndDate = CASE WHEN LTRIM(RTRIM(EBTBenefitEndDate)) != '' AND EBTBenefitEndDate != '0001-01-01' THEN EBTBenefitEndDate END,
		EBTClinicID = CASE WHEN LTRIM(RTRIM(EBTClinicID)) != '' THEN EBTClinicID END

/* Map the ebt transaction date time*/
UPDATE	@BenefitHeader
SET		TransactionDateandTime = CAST(EBTTransactionDateandTime AS DATETIME)
WHERE	IsDate(EBTTransactionDateandTime) = 1

/* Map the household back to a family, foster child or mock participant */
UPDATE	@BenefitHeader
SET		FamilyID = F.ID
FROM	@BenefitHeader H
		JOIN Family F ON F.WicId = H.EBTHouseholdID

UPDATE	@BenefitHeader
SET		IndividualID = I.ID
FROM	@BenefitHeader H
		JOIN Individual I ON I.ParticipantId = H.EBTHouseholdID

UPDATE	@BenefitHeader
SET		MockParticipantID = MP.ID
FROM	@BenefitHeader H
		JOIN MockParticipant MP ON MP.FamilyIdentifier = H.EBTHouseholdID

/* Map the unique benefit id back to a food instrument or ebt void transaction */
UPDATE	@BenefitHeader
SET		SerialNumber = CAST(EBTUniqueBenefitID AS DECIMAL(20))
WHERE	NOT EBTUniqueBenefitID LIKE '%[^0-9]%'

UPDATE	@BenefitHeader
SET		FoodInstrumentID = FI.ID
FROM	@BenefitHeader H
		JOIN FoodInstrument FI ON FI.SerialNumber = H.SerialNumber
WHERE	H.SerialNumber IS NOT NULL

UPDATE	@BenefitHeader
SET		FoodInstrumentID = EVT.FoodInstrumentID,
		EBTVoidID = EVT.EBTVoidID
FROM	@BenefitHeader H
		JOIN EBTVoidTransaction EVT ON EVT.SerialNumber = H.SerialNumber
WHERE	H.SerialNumber IS NOT NULL

/* Cast the EBTStartDate and EBTEndDate to FirstUseDate and LastUseDate */
UPDATE	@BenefitHeader
SET		FirstUseDate = CAST(EBTBenefitStartDate AS DATE)
WHERE	ISDATE(EBTBenefitStartDate) = 1

UPDATE	@BenefitHeader
SET		LastUseDate = CAST(EBTBenefitEndDate AS DATE)
WHERE	ISDATE(EBTBenefitEndDate) = 1

/* Determine the participation month based on the LastUseDate */
UPDATE	@BenefitHeader
SET		ParticipationDate = 
		CASE 
			WHEN MONTH(DATEADD(dd, 1, LastUseDate)) = MONTH(LastUseDate) THEN DATEADD(MONTH, -1, LastUseDate)
			ELSE LastUseDate
		END

UPDATE	@BenefitHeader
SET		ParticipationMonthID = PM.ID
FROM	@BenefitHeader H
		CROSS APPLY (
			SELECT	TOP 1
					PM.ID
			FROM	ParticipationMonth PM
			WHERE	PM.PMYear = YEAR(H.ParticipationDate)
			AND		PM.PMMonth = MONTH(H.ParticipationDate)
			ORDER BY PM.ID ASC
		) PM

/* Map the IsDebit flag */
UPDATE	@BenefitHeader
SET		BenefitReasonID = CAST(EBTBenefitReasonID AS INT),
		IsDebit = CASE WHEN CAST(EBTBenefitReasonID AS INT) = 2 THEN 1 ELSE 0 END
WHERE	NOT EBTBenefitReasonID LIKE '%[^0-9]%'	

/* Map the ClinicID */
IF @EBTTransmitRawClinicID = 1
BEGIN
	UPDATE	@BenefitHeader
	SET		ClinicID = C.ID
	FROM	@BenefitHeader H
			JOIN Clinic C ON C.ID = CAST(H.EBTClinicID AS INT)
	WHERE	NOT H.EBTClinicID LIKE '%[^0-9]%'	
END
ELSE
BEGIN
	UPDATE	@BenefitHeader
	SET		ClinicID = C.ID
	FROM	@BenefitHeader H
			JOIN Clinic C ON C.AlternateId = H.EBTClinicID
END

/* Populate the error codes for the header rows */
INSERT	@Errors (RowID, [Rank], ErrorCode, ReferenceData)
SELECT	H.RowID, 10, @InvalidMissingEBTransactionDateandTime, COALESCE(H.EBTTransactionDateandTime, '')
FROM	@BenefitHeader H
WHERE	H.TransactionDateandTime IS NULL
UNION ALL
SELECT	H.RowID, 20, @InvalidMissingHouseholdIDNumber, COALESCE(H.EBTHouseholdID, '')
FROM	@BenefitHeader H
WHERE	(H.FamilyID IS NULL AND H.IndividualID IS NULL AND H.MockParticipantID IS NULL)
UNION ALL
SELECT	H.RowID, 30, @InvalidMissingUniqueBenefitID, COALESCE(H.EBTUniqueBenefitID, '')
FROM	@BenefitHeader H
WHERE	(H.SerialNumber IS NULL) OR (DATALENGTH(H.EBTUniqueBenefitID) > 10)
UNION ALL
SELECT	H.RowID, 40, @InvalidMissingBenefitStartDate, COALESCE(H.EBTBenefitStartDate, '')
FROM	@BenefitHeader H
WHERE	(H.FirstUseDate IS NULL)
UNION ALL
SELECT	H.RowID, 50, @InvalidMissingBenefitEndDate, COALESCE(H.EBTBenefitEndDate, '')
FROM	@BenefitHeader H
WHERE	(H.ParticipationMonthID IS NULL)
UNION ALL
SELECT	H.RowID, 60, @InvalidMissingBenefitReasonID, COALESCE(H.EBTBenefitReasonID, '')
FROM	@BenefitHeader H
WHERE	(H.BenefitReasonID IS NULL OR NOT H.BenefitReasonID IN (1, 2))

/* Populate the detail rows */
DECLARE @BenefitDetail TABLE (
	RowID INT,
	EBTCategoryCode VARCHAR(MAX),
	EBTSubcategoryCode VARCHAR(MAX),
	EBTQuantity VARCHAR(MAX),
	FoodCategoryID INT,
	FoodSubcategoryID INT,
	Quantity FLOAT
)

INSERT	@BenefitDetail (RowID, EBTCategoryCode, EBTSubcategoryCode, EBTQuantity)
SELECT	RowID = CAST(MAX(CASE WHEN C.ID = 2 THEN C.String END) AS INT),
		EBTCategoryCode = MAX(CASE WHEN C.ID = 3 THEN C.String END),
		EBTSubcategoryCode = MAX(CASE WHEN C.ID = 4 THEN C.String END),
		EBTQuantity = MAX(CASE WHEN C.ID = 5 THEN C.String END)
FROM	dbo.SplitText (@FileData, CHAR(13)) R
		CROSS APPLY dbo.SplitText(R.String, '|') C
WHERE	R.String LIKE 'R|%'
GROUP BY R.ID

/* Map the Category Code */
UPDATE	@BenefitDetail
SET		FoodCategoryID = FC.ID
FROM	@BenefitDetail R
		JOIN FoodCategory FC on FC.CategoryCode = R.EBTCategoryCode

/* Map the Subcategory Code */
UPDATE	@BenefitDetail
SET		FoodSubcategoryID = FSC.ID
FROM	@BenefitDetail R
		CROSS APPLY (
			SELECT	TOP 1
					FSC.ID
			FROM	FoodSubcategory FSC 
					JOIN FoodCategory FC ON FC.ID = FSC.FoodCategoryID
			WHERE	FC.CategoryCode = R.EBTCategoryCode
			AND		FSC.SubcategoryCode = R.EBTSubcategoryCode
			ORDER BY FSC.ID
		) FSC

/* Map the Quantity */
DECLARE @Now DATETIME = GETDATE()
DECLARE @Today DATETIME = CAST(CAST(@Now AS DATE) AS DATETIME)

UPDATE	@BenefitDetail
SET		Quantity = CAST(EBTQuantity AS FLOAT)
WHERE	NOT EBTQuantity LIKE '%[^.0-9]%'
AND		NOT EBTQuantity LIKE '%.%.%'

/* Convert cash value benefits back to pennies */
UPDATE	@BenefitDetail
SET		Quantity = Quantity * 100.0
WHERE	EBTCategoryCode = '19'

/* Convert foodinstrument formula back to the original RFOs */
UPDATE	@BenefitDetail
SET		Quantity = Quantity * COALESCE(FSCA.ReconstitutedFluidOunces, 1)
FROM	@BenefitDetail R
		JOIN @BenefitHeader H ON H.RowID = R.RowID
		JOIN FoodInstrument FI ON FI.ID = H.FoodInstrumentID
		CROSS APPLY (
	            SELECT	TOP 1 
			            FSCA.*
	            FROM	FoodSubCategoryAuthorization FSCA
	            WHERE	FSCA.FoodSubCategoryID = R.FoodSubCategoryID
	            AND		FSCA.StartDate <= FI.FirstUseDate
	            AND		FSCA.CreatedDate < COALESCE(FI.IssuedDate, FI.FirstUseDate)
	            ORDER BY FSCA.StartDate DESC
		) FSCA
WHERE	R.EBTCategoryCode IN ('21', '31', '41')	

/* Convert ebt void formula back to the original RFOs */
UPDATE	@BenefitDetail
SET		Quantity = Quantity * COALESCE(FSCA.ReconstitutedFluidOunces, 1)
FROM	@BenefitDetail R
		JOIN @BenefitHeader H ON H.RowID = R.RowID
		JOIN EBTVoid EV ON EV.ID = H.EBTVoidID
		CROSS APPLY (
	            SELECT	TOP 1 
			            FSCA.*
	            FROM	FoodSubCategoryAuthorization FSCA
	            WHERE	FSCA.FoodSubCategoryID = R.FoodSubCategoryID
	            AND		FSCA.StartDate <= EV.FirstUseDate
	            AND		FSCA.CreatedDate < EV.CreatedDate
	            ORDER BY FSCA.StartDate DESC
		) FSCA
WHERE	R.EBTCategoryCode IN ('21', '31', '41')	

/* Convert unmapped formula back to the original RFOs */
UPDATE	@BenefitDetail
SET		Quantity = Quantity * COALESCE(FSCA.ReconstitutedFluidOunces, 1)
FROM	@BenefitDetail R
		JOIN @BenefitHeader H ON H.RowID = R.RowID
		CROSS APPLY (
	            SELECT	TOP 1 
			            FSCA.*
	            FROM	FoodSubCategoryAuthorization FSCA
	            WHERE	FSCA.FoodSubCategoryID = R.FoodSubCategoryID
	            AND		FSCA.StartDate <= H.FirstUseDate
	            AND		FSCA.CreatedDate < H.TransactionDateandTime
	            ORDER BY FSCA.StartDate DESC
		) FSCA
WHERE	R.EBTCategoryCode IN ('21', '31', '41')
AND     H.FoodInstrumentID IS NULL AND H.EBTVoidID IS NULL

/* Populate the error codes for the header rows */
INSERT	@Errors (RowID, [Rank], ErrorCode, ReferenceData)
SELECT	R.RowID, 70, @InvalidMissingCategoryCode, COALESCE(R.EBTCategoryCode, '')
FROM	@BenefitDetail R
WHERE	R.FoodCategoryID IS NULL
UNION ALL
SELECT	R.RowID, 80, @InvalidMissingSubcategoryCode, COALESCE(R.EBTSubcategoryCode, '')
FROM	@BenefitDetail R
WHERE	R.FoodSubcategoryID IS NULL
UNION ALL
SELECT	R.RowID, 90, @InvalidMissingBenefitQuantity, COALESCE(R.EBTQuantity, '')
FROM	@BenefitDetail R
WHERE	R.Quantity IS NULL

SELECT	@Now = GETDATE()

/* Save the detail data if no errors were encountered */
IF NOT EXISTS (SELECT 1 FROM @Errors)
BEGIN
	DECLARE @HeaderRows TABLE (ID INT, SerialNumber DECIMAL(20), TransactionDateandTime DATETIME)

	INSERT	EBTBenefitActivity (
			EBTBenefitActivityFileID, EBTFamilyId, ParticipationMonthID, FamilyID, IndividualID, MockParticipantID,
			UniqueBenefitId, FoodInstrumentID, IsDebit, EBTCardNumber, EBTClinicId, ClinicID,
			FirstUseDate, LastUseDate, BenefitReasonID, IsReconciled, BenefitAdjustmentDatetime,
			CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
		)
	OUTPUT	INSERTED.ID, INSERTED.UniqueBenefitId, INSERTED.BenefitAdjustmentDatetime INTO @HeaderRows (ID, SerialNumber, TransactionDateandTime)
	SELECT	F.FileID, H.EBTHouseholdID, H.ParticipationMonthID, H.FamilyID, H.IndividualID, H.MockParticipantID,
			H.SerialNumber, CASE WHEN H.IsDebit = 0 THEN H.FoodInstrumentID ELSE NULL END, H.IsDebit, H.EBTCardNumber, H.EBTClinicId, H.ClinicID,
			H.FirstUseDate, H.LastUseDate, H.BenefitReasonID, 0, H.TransactionDateandTime,
			@Now, F.AppUserID, @Now, F.AppUserID
	FROM	@BenefitHeader H
			CROSS APPLY @FileHeader F
	ORDER BY H.RowID

	INSERT	EBTBenefitActivityDetail (
			EBTBenefitActivityID, FoodCategoryCode, FoodSubcategoryCode, FoodSubcategoryID,	BenefitQuantity,
			CreatedDate, CreatedByAppUserID, LastModifiedDate, LastModifiedByAppUserID
	)

	SELECT	HR.ID, R.EBTCategoryCode, R.EBTSubcategoryCode, R.FoodSubcategoryID, R.Quantity,
			@Now, F.AppUserID, @Now, F.AppUserID
	FROM	@BenefitDetail R
			JOIN @BenefitHeader H ON H.RowID = R.RowID
			JOIN @HeaderRows HR ON HR.SerialNumber = H.SerialNumber AND HR.TransactionDateandTime = H.TransactionDateandTime
			CROSS APPLY @FileHeader F
END

SELECT	E.RowID, E.ErrorCode, E.ReferenceData
FROM	@Errors E
ORDER BY E.RowID, E.[Rank]
				]]>.Value

            ' Fills {0}..{9} (the raw-clinic switch and the nine error codes) and writes the text
            ' "{0}" into the {10} slot, so the returned SQL keeps exactly one placeholder for Save
            ' to fill with the row text. Any other literal brace added to the SQL would have to be
            ' doubled or String.Format throws.
            Return String.Format(sqlXML, "1", "8803", "1020", "2022", "2008", "2009", "2021", "2013", "2014", "2015", "{0}")
        End Function

        Public Sub Add(ByVal Row As String)
            If (Not String.IsNullOrWhiteSpace(Row) AndAlso Not Row.Contains("'") AndAlso Not Row.Contains(ControlChars.Cr) AndAlso Not Row.Contains(ControlChars.Lf)) Then
                ' A separator goes only between rows, so the text has no leading or trailing empty
                ' line for the SQL split to see.
                If (Builder.Length > 0) Then
                    Builder.AppendLine()
                End If
                Builder.Append(Row)
            End If
        End Sub

        ''' <summary>
        ''' The F row carries the saved file record ID in field 2 and the logged-in user ID in field
        ''' 3. The SQL turns these into FileID and AppUserID, which stamp every inserted row.
        ''' </summary>
        Public Sub AddFileRow(ByVal EBTBenefitActivityFileID As Integer)
            Add(String.Format("F|{0}|{1}", EBTBenefitActivityFileID, AppUser.LoggedInUserID))
        End Sub

        ''' <summary>
        ''' Field order here must match the C.ID positions read in the SQL: 2 RowID, 3 transaction
        ''' time, 4 household, 5 unique benefit ID, 6 card, 7 start, 8 end, 9 reason, 10 clinic.
        ''' Dates are written as fixed ISO-style text so the SQL casts do not depend on culture. An
        ''' unset DateTime formats to the year-one default, which the cleanup step or ISDATE treats
        ''' as missing, so the row gets an error.
        ''' </summary>
        Public Sub AddHeaderRow(ByVal RowID As Integer, ByVal EBTAdjustmentDatetime As Date, ByVal EBTHouseholdID As String, ByVal EBTUniqueBenefitID As String, ByVal EBTCardNumber As String, ByVal EBTBenefitStartDate As Date, ByVal EBTBenefitEndDate As Date, ByVal EBTBenefitReasonID As String, ByVal EBTClinicID As String)
            Add(String.Format("H|{0}|{1}|{2}|{3}|{4}|{5}|{6}|{7}|{8}", _
                              RowID, _
                              EBTAdjustmentDatetime.ToString("yyyy-MM-dd HH:mm:ss.fff"), _
                              If(EBTHouseholdID, String.Empty), _
                              If(EBTUniqueBenefitID, String.Empty), _
                              If(EBTCardNumber, String.Empty), _
                              EBTBenefitStartDate.ToString("yyyy-MM-dd"), _
                              EBTBenefitEndDate.ToString("yyyy-MM-dd"), _
                              If(EBTBenefitReasonID, String.Empty), _
                              If(EBTClinicID, String.Empty)))
        End Sub

        ''' <summary>
        ''' RowID must equal the RowID of its H row, because the SQL joins detail to header on it
        ''' for the formula conversion and for the final detail insert.
        ''' </summary>
        Public Sub AddDetailRow(ByVal RowID As Integer, ByVal CategoryCode As String, ByVal SubcategoryCode As String, ByVal Quantity As String)
            Add(String.Format("R|{0}|{1}|{2}|{3}", RowID, If(CategoryCode, String.Empty), If(SubcategoryCode, String.Empty), If(Quantity, String.Empty)))
        End Sub

        ''' <summary>
        ''' Runs the complete validate-and-insert batch in one call. The returned list holds only
        ''' error rows, so an empty list means every row passed and all rows were inserted.
        ''' </summary>
        Public Function Save(ByVal svc As IDataService) As List(Of DailyBenefitActivityResult)
            Using db As New FoodContext(svc)
                ' Me.SQL still contains the single {0} left by GetSQL, and the builder text
                ' replaces it inside the quoted @FileData declaration.
                Dim results = db.ExecuteSQLQuery(Of DailyBenefitActivityResult)(String.Format(Me.SQL, Builder.ToString()))
                db.SaveChanges()
                Return results
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Set only by the constructor that takes a service; it is handed unchanged to Builder.Save in
    ''' ResponseMessage.
    ''' </summary>
    Private Property DataService As IDataService


    '''<summary>
    '''Default constructor
    '''</summary>
    Public Sub New()
        ' Both constructors pass through here, so the batch group and process identifiers are set
        ' before any processing.
        MyBase.New()
        Me.BatchProcessType = Lookup.BatchGroups.DailyBenefitActivityFile
        Me.BatchProcessID = Lookup.BatchProcessEnum.RetrieveEBTDailyBenefitActivityFileviaFTP
    End Sub
    ''' <summary>
    ''' Use this constructor to pass along a data service (i.e. a fake)
    ''' to help with unit testing
    ''' </summary>
    ''' <param name="svc"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal svc As IDataService)
        ' Chains to the parameterless constructor so the batch identifiers are set the same way,
        ' then keeps the supplied service.
        Me.New()
        DataService = svc
    End Sub


    ''' <summary>
    ''' Reads the XML batch file and turns each DailyBenefitActivityBatchFile element into one H row
    ''' plus R rows for its detail objects. It then runs the builder's SQL and copies the returned
    ''' errors into the rejected-detail table. It returns True for success or no data, and False for
    ''' a load failure, an empty result or rejected rows.
    ''' </summary>
    Protected Overrides Function ResponseMessage() As Boolean
        Dim rowNo As Integer = 0

        Dim fileDoc As New XmlDocument()
        Dim batchNode As XmlNode


        Try
            ' A file that cannot be read or parsed ends processing here with zero counts and the
            ' exception text. No EBTBenefitActivityFile record has been saved at this point.
            fileDoc.Load(Me.FileName())
        Catch ex As Exception
            InnerException = ex.ToString
            SetErrorValues()
            RecordCount = 0
            RejectedCount = 0
            GenerateHeaderRecord(m_MessageType)
            Return False
        End Try

        Dim colNames As New List(Of String)

        Dim nodes As XmlNodeList = fileDoc.GetElementsByTagName("DailyBenefitActivityBatchFile")

        ' An XML file with no batch elements counts as a successful empty run. The check comes
        ' before the file record is saved, so such files leave no EBTBenefitActivityFile row.
        If (nodes.Count = 0) Then
            'No daily benefit activities to process
            BatchProcessError = Lookup.BatchProcessErrorEnum.NoDatatoProcess
            IsSuccessful = True
            RecordCount = 0
            RejectedCount = 0
            GenerateHeaderRecord(m_MessageType)
            Return True
        End If

        Dim DailyBenefitActivities As New List(Of EBTBenefitActivity)
        Dim activityFile As New EBTBenefitActivityFile

        ' The file record is saved before the rows are built because its ID goes into the F row
        ' and becomes EBTBenefitActivityFileID on every inserted activity.
        activityFile.EBTBenefitActivityFileName = IO.Path.GetFileName(Me.FileName())
        activityFile.FileProcessDateTime = TormevoDateTime.Now()
        activityFile.Save()

        ' When <DailyBenefitActivity> wrapper elements are present, their tags are removed so the
        ' fields they enclosed become direct children of each batch element. The loop below reads
        ' only ChildNodes of a batch element.
        Dim rootIndex As Integer = fileDoc.InnerXml.IndexOf("<DailyBenefitActivity>")
        If (rootIndex > 0) Then
            Dim rawXML As String = fileDoc.InnerXml
            rawXML = rawXML.Replace("<DailyBenefitActivity>", "")
            rawXML = rawXML.Replace("</DailyBenefitActivity>", "")
            ' Assigning InnerXml rebuilds the document, so the element list is fetched again to
            ' walk nodes of the new tree.
            fileDoc.InnerXml = rawXML
            nodes = fileDoc.GetElementsByTagName("DailyBenefitActivityBatchFile")
        End If

        Dim Builder As New DailyBenefitActivityBatchFileProcessorRowBuilder()

        Builder.AddFileRow(activityFile.ID)

        ' Each batch element becomes one record. rowNo numbers them from 1 and that number is the
        ' RowID reported back with any error.
        For Each batchNode In nodes

            rowNo += 1

            ' Values are reset for every record so a missing element yields Nothing or a default
            ' date rather than the previous record's value. The SQL then flags it as invalid.
            Dim dailyBenefitActivityDateandTime As DateTime = New DateTime()
            Dim ebtHouseholdID As String = Nothing
            Dim eBTUniqueBenefitID As String = Nothing
            Dim eBTCardNumber As String = Nothing
            Dim ebtBenefitStartDate As DateTime = New DateTime()
            Dim ebtBenefitEndDate As DateTime = New DateTime()
            Dim eBTBenefitReasonID As String = Nothing
            Dim ebtClinicID As String = Nothing

            For Each node As XmlNode In batchNode.ChildNodes
                Select Case node.Name
                    Case "DailyBenefitActivityDetailObject"
                        Dim categoryCode As String = Nothing
                        Dim subCategoryCode As String = Nothing
                        Dim quantity As String = Nothing

                        ' Each detail object is read on its own. Missing child elements leave
                        ' Nothing, which becomes an empty field in the R row.
                        For Each detailNode As Xml.XmlNode In node.ChildNodes
                            Select Case detailNode.Name
                                Case "CategoryCode"
                                    categoryCode = detailNode.InnerText
                                Case "SubcategoryCode"
                                    subCategoryCode = detailNode.InnerText
                                Case "BenefitQuantity"
                                    Try
                                        ' The quantity is made positive and formatted with two
                                        ' decimals, so "-3.5" becomes "3.50". Text that CDec
                                        ' cannot convert leaves quantity as Nothing instead of
                                        ' stopping the file.
                                        quantity = (Math.Abs(CDec(detailNode.InnerText()))).ToString("0.00")
                                    Catch
                                    End Try
                                Case Else
                                    'ignore node
                            End Select
                        Next
                        ' Detail rows are written as soon as they are read, which can be before
                        ' their header row in the text. The SQL groups and joins by RowID, so the
                        ' order of R and H lines does not matter.
                        Builder.AddDetailRow(rowNo, categoryCode, subCategoryCode, quantity)
                    Case "BenefitAdjustmentDateandTime"
                        Try
                            ' A value that cannot be converted leaves the default DateTime. The
                            ' SQL cannot cast that default to DATETIME, so the row gets the
                            ' rank-10 error.
                            dailyBenefitActivityDateandTime = TormevoDateTime.ConvertFromEBT(CDate(node.InnerText))
                        Catch
                        End Try
                    Case "HouseholdID"
                        ebtHouseholdID = node.InnerText
                    Case "UniqueBenefitID"
                        eBTUniqueBenefitID = node.InnerText
                    Case "EBTCardNumber"
                        eBTCardNumber = node.InnerText
                    Case "BenefitStartDate"
                        Try
                            ' A conversion failure is swallowed. The default date is written as
                            ' the year-one text, which the SQL cleanup nulls, so the row gets the
                            ' start-date error.
                            ebtBenefitStartDate = CDate(node.InnerText)
                        Catch
                        End Try
                    Case "BenefitEndDate"
                        Try
                            ' As with the start date, a failed conversion ends as a missing
                            ' LastUseDate, hence no participation month and the rank-50 error.
                            ebtBenefitEndDate = CDate(node.InnerText)
                        Catch
                        End Try
                    Case "BenefitReasonID"
                        eBTBenefitReasonID = node.InnerText
                    Case "ClinicID"
                        ebtClinicID = node.InnerText
                    Case Else
                        'ignore node
                End Select

            Next

            ' The header row is added after all child nodes are read, so field order in the XML
            ' does not matter.
            Builder.AddHeaderRow(rowNo, dailyBenefitActivityDateandTime, ebtHouseholdID, eBTUniqueBenefitID, eBTCardNumber, ebtBenefitStartDate, ebtBenefitEndDate, eBTBenefitReasonID, ebtClinicID)

        Next

        ' One call validates and, only when nothing fails, inserts all records. Each returned row
        ' is one error for one record, ordered by row and rank.
        Dim results As List(Of DailyBenefitActivityResult) = Builder.Save(DataService)
        For Each result In results
            ' Each error becomes a rejected-detail row keyed by the original row number. Its
            ' ReferenceData goes into colNames in the same order, so index i of colNames pairs
            ' with the i-th rejected row in the loop further down.
            Dim rowData As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow = BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(result.RowID, result.ErrorCode)
            colNames.Add(result.ReferenceData)
        Next

        ' rowNo is zero when the batch elements had no usable content to count. In that case the
        ' run is reported as a failure with no data rather than a success.
        If rowNo > 0 Then
            ' Rejected count is the number of error rows, not the number of distinct failing
            ' records. One record with three bad fields adds three.
            RejectedCount = BatchData.BatchConfirmationRejectedDetail.Count
            RecordCount = rowNo

            GenerateHeaderRecord(m_MessageType)

            ' Any rejection means the SQL inserted nothing, so the whole file is reported as
            ' failed even if most rows were valid.
            If RejectedCount > 0 Then
                SetErrorValues()
                InnerException &= " XML file was processed with errors. Check the Response Message file for the details."
                Dim rejectedrowCounter As Integer = 0

                For Each BatchConfirmMissingRow As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow In BatchData.BatchConfirmationRejectedDetail

                    ' Builds one readable line per rejection from the row number and error code,
                    ' for example " Row 3 had error code ..." followed by the offending value when
                    ' one was collected.
                    InnerException &= vbNewLine + " Row " + BatchConfirmMissingRow.OriginalRowCount.ToString + " had error code " + BatchConfirmMissingRow.FunctionReturnCode

                    ' Display the cell value for human reading.
                    If colNames.Count > rejectedrowCounter Then
                        ' The quoted value is the raw text from the file, or empty when it was
                        ' missing, as supplied by COALESCE in the SQL.
                        InnerException += ", the value in the file was '" + colNames(rejectedrowCounter) + "'"
                    End If
                    rejectedrowCounter += 1
                Next
                Return False
            End If
        Else
            BatchProcessError = Lookup.BatchProcessErrorEnum.NoDatatoProcess
            IsSuccessful = False
            RecordCount = 0
            RejectedCount = 0
            InnerException = "XML file contained no detailed records."
            GenerateHeaderRecord(m_MessageType)
            Return False
        End If

        ' Reached only when every row passed validation, so the activity and detail rows for this
        ' file have been inserted.
        BatchProcessError = Lookup.BatchProcessErrorEnum.Success
        IsSuccessful = True
        InnerException = ""
        Return True
    End Function

    ''' <summary>
    ''' Shared by the load-failure and rejected-row paths so both report the same invalid-data error
    ''' and a failed run.
    ''' </summary>
    Private Sub SetErrorValues()
        BatchProcessError = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinXMLFile
        IsSuccessful = False
    End Sub

End Class
