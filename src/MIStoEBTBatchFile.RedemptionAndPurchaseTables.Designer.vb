Partial Public Class MIStoEBTBatchFile
    Inherits Global.System.Data.DataSet
    
    Partial Public Class RedemptionTransactionObjectDataTable
        Inherits Global.System.Data.TypedTableBase(Of RedemptionTransactionObjectRow)
        
        Private columnRedemptionTransactionObject_Id As Global.System.Data.DataColumn
        
        Private columnEBTTransactionID As Global.System.Data.DataColumn
        
        Private columnRedemptionTransactionTypeID As Global.System.Data.DataColumn
        
        Private columnEBTTransactionDatetime As Global.System.Data.DataColumn
        
        Private columnVendorID As Global.System.Data.DataColumn
        
        Private columnVendorTransactionDatetime As Global.System.Data.DataColumn
        
        Private columnVendorPeerGroupID As Global.System.Data.DataColumn
        
        Private columnSettlementDate As Global.System.Data.DataColumn
        
        Private columnBusinessDate As Global.System.Data.DataColumn
        
        Private columnForwardingInstitutionID As Global.System.Data.DataColumn
        
        Private columnReceivingInstitutionID As Global.System.Data.DataColumn
        
        Private columnAcquiringInstitutionID As Global.System.Data.DataColumn
        
        Private columnTerminalID As Global.System.Data.DataColumn
        
        Private columnRecordSequenceNumber As Global.System.Data.DataColumn
        
        Private columnHouseholdID As Global.System.Data.DataColumn
        
        Private columnEBTCardNumber As Global.System.Data.DataColumn
        
        Private columnBenefitStartDate As Global.System.Data.DataColumn
        
        Private columnBenefitEndDate As Global.System.Data.DataColumn
        
        Private columnRequestedAmount As Global.System.Data.DataColumn
        
        Private columnSettledAmount As Global.System.Data.DataColumn
        
        Private columnTotalNTEAdjustments As Global.System.Data.DataColumn
        
        Private columnDiscountAmount As Global.System.Data.DataColumn
        
        Private columnCreditDebitIndicator As Global.System.Data.DataColumn
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event RedemptionTransactionObjectRowDeleted As RedemptionTransactionObjectRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Overloads Sub AddRedemptionTransactionObjectRow(ByVal row As RedemptionTransactionObjectRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Overloads Function AddRedemptionTransactionObjectRow( _
                    ByVal EBTTransactionID As String,  _
                    ByVal RedemptionTransactionTypeID As Short,  _
                    ByVal EBTTransactionDatetime As String,  _
                    ByVal VendorID As String,  _
                    ByVal VendorTransactionDatetime As String,  _
                    ByVal VendorPeerGroupID As Long,  _
                    ByVal SettlementDate As String,  _
                    ByVal BusinessDate As String,  _
                    ByVal ForwardingInstitutionID As String,  _
                    ByVal ReceivingInstitutionID As String,  _
                    ByVal AcquiringInstitutionID As String,  _
                    ByVal TerminalID As String,  _
                    ByVal RecordSequenceNumber As String,  _
                    ByVal HouseholdID As String,  _
                    ByVal EBTCardNumber As String,  _
                    ByVal BenefitStartDate As String,  _
                    ByVal BenefitEndDate As String,  _
                    ByVal RequestedAmount As Decimal,  _
                    ByVal SettledAmount As Decimal,  _
                    ByVal TotalNTEAdjustments As Decimal,  _
                    ByVal DiscountAmount As Decimal,  _
                    ByVal CreditDebitIndicator As Short) As RedemptionTransactionObjectRow
            Dim rowRedemptionTransactionObjectRow As RedemptionTransactionObjectRow = CType(Me.NewRow,RedemptionTransactionObjectRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, EBTTransactionID, RedemptionTransactionTypeID, EBTTransactionDatetime, VendorID, VendorTransactionDatetime, VendorPeerGroupID, SettlementDate, BusinessDate, ForwardingInstitutionID, ReceivingInstitutionID, AcquiringInstitutionID, TerminalID, RecordSequenceNumber, HouseholdID, EBTCardNumber, BenefitStartDate, BenefitEndDate, RequestedAmount, SettledAmount, TotalNTEAdjustments, DiscountAmount, CreditDebitIndicator}
            rowRedemptionTransactionObjectRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowRedemptionTransactionObjectRow)
            Return rowRedemptionTransactionObjectRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As RedemptionTransactionObjectDataTable = CType(MyBase.Clone,RedemptionTransactionObjectDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New RedemptionTransactionObjectDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnRedemptionTransactionObject_Id = MyBase.Columns("RedemptionTransactionObject_Id")
            Me.columnEBTTransactionID = MyBase.Columns("EBTTransactionID")
            Me.columnRedemptionTransactionTypeID = MyBase.Columns("RedemptionTransactionTypeID")
            Me.columnEBTTransactionDatetime = MyBase.Columns("EBTTransactionDatetime")
            Me.columnVendorID = MyBase.Columns("VendorID")
            Me.columnVendorTransactionDatetime = MyBase.Columns("VendorTransactionDatetime")
            Me.columnVendorPeerGroupID = MyBase.Columns("VendorPeerGroupID")
            Me.columnSettlementDate = MyBase.Columns("SettlementDate")
            Me.columnBusinessDate = MyBase.Columns("BusinessDate")
            Me.columnForwardingInstitutionID = MyBase.Columns("ForwardingInstitutionID")
            Me.columnReceivingInstitutionID = MyBase.Columns("ReceivingInstitutionID")
            Me.columnAcquiringInstitutionID = MyBase.Columns("AcquiringInstitutionID")
            Me.columnTerminalID = MyBase.Columns("TerminalID")
            Me.columnRecordSequenceNumber = MyBase.Columns("RecordSequenceNumber")
            Me.columnHouseholdID = MyBase.Columns("HouseholdID")
            Me.columnEBTCardNumber = MyBase.Columns("EBTCardNumber")
            Me.columnBenefitStartDate = MyBase.Columns("BenefitStartDate")
            Me.columnBenefitEndDate = MyBase.Columns("BenefitEndDate")
            Me.columnRequestedAmount = MyBase.Columns("RequestedAmount")
            Me.columnSettledAmount = MyBase.Columns("SettledAmount")
            Me.columnTotalNTEAdjustments = MyBase.Columns("TotalNTEAdjustments")
            Me.columnDiscountAmount = MyBase.Columns("DiscountAmount")
            Me.columnCreditDebitIndicator = MyBase.Columns("CreditDebitIndicator")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Private Sub InitClass()
            Me.columnRedemptionTransactionObject_Id = New Global.System.Data.DataColumn("RedemptionTransactionObject_Id", GetType(Integer), Nothing, Global.System.Data.MappingType.Hidden)
            MyBase.Columns.Add(Me.columnRedemptionTransactionObject_Id)
            Me.columnEBTTransactionID = New Global.System.Data.DataColumn("EBTTransactionID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEBTTransactionID)
            Me.columnRedemptionTransactionTypeID = New Global.System.Data.DataColumn("RedemptionTransactionTypeID", GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRedemptionTransactionTypeID)
            Me.columnEBTTransactionDatetime = New Global.System.Data.DataColumn("EBTTransactionDatetime", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEBTTransactionDatetime)
            Me.columnVendorID = New Global.System.Data.DataColumn("VendorID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorID)
            Me.columnVendorTransactionDatetime = New Global.System.Data.DataColumn("VendorTransactionDatetime", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorTransactionDatetime)
            Me.columnVendorPeerGroupID = New Global.System.Data.DataColumn("VendorPeerGroupID", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPeerGroupID)
            Me.columnSettlementDate = New Global.System.Data.DataColumn("SettlementDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSettlementDate)
            Me.columnBusinessDate = New Global.System.Data.DataColumn("BusinessDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBusinessDate)
            Me.columnForwardingInstitutionID = New Global.System.Data.DataColumn("ForwardingInstitutionID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnForwardingInstitutionID)
            Me.columnReceivingInstitutionID = New Global.System.Data.DataColumn("ReceivingInstitutionID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnReceivingInstitutionID)
            Me.columnAcquiringInstitutionID = New Global.System.Data.DataColumn("AcquiringInstitutionID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAcquiringInstitutionID)
            Me.columnTerminalID = New Global.System.Data.DataColumn("TerminalID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTerminalID)
            Me.columnRecordSequenceNumber = New Global.System.Data.DataColumn("RecordSequenceNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRecordSequenceNumber)
            Me.columnHouseholdID = New Global.System.Data.DataColumn("HouseholdID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnHouseholdID)
            Me.columnEBTCardNumber = New Global.System.Data.DataColumn("EBTCardNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEBTCardNumber)
            Me.columnBenefitStartDate = New Global.System.Data.DataColumn("BenefitStartDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBenefitStartDate)
            Me.columnBenefitEndDate = New Global.System.Data.DataColumn("BenefitEndDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBenefitEndDate)
            Me.columnRequestedAmount = New Global.System.Data.DataColumn("RequestedAmount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRequestedAmount)
            Me.columnSettledAmount = New Global.System.Data.DataColumn("SettledAmount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSettledAmount)
            Me.columnTotalNTEAdjustments = New Global.System.Data.DataColumn("TotalNTEAdjustments", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTotalNTEAdjustments)
            Me.columnDiscountAmount = New Global.System.Data.DataColumn("DiscountAmount", GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDiscountAmount)
            Me.columnCreditDebitIndicator = New Global.System.Data.DataColumn("CreditDebitIndicator", GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCreditDebitIndicator)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnRedemptionTransactionObject_Id}, true))
            Me.columnRedemptionTransactionObject_Id.AutoIncrement = true
            Me.columnRedemptionTransactionObject_Id.AllowDBNull = false
            Me.columnRedemptionTransactionObject_Id.Unique = true
            Me.columnRedemptionTransactionObject_Id.Namespace = "http://tempuri.org/MIStoEBTBatchFile.xsd"
            Me.columnEBTTransactionID.AllowDBNull = false
            Me.columnRedemptionTransactionTypeID.AllowDBNull = false
            Me.columnEBTTransactionDatetime.AllowDBNull = false
            Me.columnVendorID.AllowDBNull = false
            Me.columnVendorTransactionDatetime.AllowDBNull = false
            Me.columnVendorPeerGroupID.AllowDBNull = false
            Me.columnSettlementDate.AllowDBNull = false
            Me.columnBusinessDate.AllowDBNull = false
            Me.columnForwardingInstitutionID.AllowDBNull = false
            Me.columnReceivingInstitutionID.AllowDBNull = false
            Me.columnAcquiringInstitutionID.AllowDBNull = false
            Me.columnTerminalID.AllowDBNull = false
            Me.columnRecordSequenceNumber.AllowDBNull = false
            Me.columnHouseholdID.AllowDBNull = false
            Me.columnEBTCardNumber.AllowDBNull = false
            Me.columnBenefitStartDate.AllowDBNull = false
            Me.columnBenefitEndDate.AllowDBNull = false
            Me.columnRequestedAmount.AllowDBNull = false
            Me.columnSettledAmount.AllowDBNull = false
            Me.columnTotalNTEAdjustments.AllowDBNull = false
            Me.columnDiscountAmount.AllowDBNull = false
            Me.columnCreditDebitIndicator.AllowDBNull = false
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Function NewRedemptionTransactionObjectRow() As RedemptionTransactionObjectRow
            Return CType(Me.NewRow,RedemptionTransactionObjectRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New RedemptionTransactionObjectRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(RedemptionTransactionObjectRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.RedemptionTransactionObjectRowChangedEvent) Is Nothing) Then
                RaiseEvent RedemptionTransactionObjectRowChanged(Me, New RedemptionTransactionObjectRowChangeEvent(CType(e.Row,RedemptionTransactionObjectRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.RedemptionTransactionObjectRowChangingEvent) Is Nothing) Then
                RaiseEvent RedemptionTransactionObjectRowChanging(Me, New RedemptionTransactionObjectRowChangeEvent(CType(e.Row,RedemptionTransactionObjectRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.RedemptionTransactionObjectRowDeletedEvent) Is Nothing) Then
                RaiseEvent RedemptionTransactionObjectRowDeleted(Me, New RedemptionTransactionObjectRowChangeEvent(CType(e.Row,RedemptionTransactionObjectRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.RedemptionTransactionObjectRowDeletingEvent) Is Nothing) Then
                RaiseEvent RedemptionTransactionObjectRowDeleting(Me, New RedemptionTransactionObjectRowChangeEvent(CType(e.Row,RedemptionTransactionObjectRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Sub RemoveRedemptionTransactionObjectRow(ByVal row As RedemptionTransactionObjectRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As MIStoEBTBatchFile = New MIStoEBTBatchFile()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "RedemptionTransactionObjectDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class PurchaseDetailObjectDataTable
        Inherits Global.System.Data.TypedTableBase(Of PurchaseDetailObjectRow)
        
        Private columnRedemptionTransactionObject_Id As Global.System.Data.DataColumn
        
        Private columnUpcPluCode As Global.System.Data.DataColumn
        
        Private columnUpcDescription As Global.System.Data.DataColumn
        
        Private columnBenefitUnitDescription As Global.System.Data.DataColumn
        
        Private columnRequestedPurchaseDetailAmount As Global.System.Data.DataColumn
        
        Private columnUPCCategoryCode As Global.System.Data.DataColumn
        
        Private columnUPCSubcategoryCode As Global.System.Data.DataColumn
        
        Private columnRequestedQuantity As Global.System.Data.DataColumn
        
        Private columnExchangeSize As Global.System.Data.DataColumn
        
        Private columnPaidAmount As Global.System.Data.DataColumn
        
        Private columnBenefitCategoryCode As Global.System.Data.DataColumn
        
        Private columnBenefitSubcategoryCode As Global.System.Data.DataColumn
        
        Private columnApprovedQuantity As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "PurchaseDetailObject"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property RedemptionTransactionObject_IdColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRedemptionTransactionObject_Id
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property UpcPluCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnUpcPluCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property UpcDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnUpcDescription
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property BenefitUnitDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBenefitUnitDescription
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property RequestedPurchaseDetailAmountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRequestedPurchaseDetailAmount
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property UPCCategoryCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnUPCCategoryCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property UPCSubcategoryCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnUPCSubcategoryCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property RequestedQuantityColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRequestedQuantity
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property ExchangeSizeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnExchangeSize
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property PaidAmountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPaidAmount
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property BenefitCategoryCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBenefitCategoryCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property BenefitSubcategoryCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBenefitSubcategoryCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property ApprovedQuantityColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnApprovedQuantity
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As PurchaseDetailObjectRow
            Get
                Return CType(Me.Rows(index),PurchaseDetailObjectRow)
            End Get
        End Property
        
    End Class
    
End Class
