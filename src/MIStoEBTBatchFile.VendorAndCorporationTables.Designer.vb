Option Strict Off
Option Explicit On

Partial Public Class MIStoEBTBatchFile
    Inherits Global.System.Data.DataSet
    
    Partial Public Class WICVendorBatchFileDataTable
        Inherits Global.System.Data.TypedTableBase(Of WICVendorBatchFileRow)
        
        Private columnVendorID As Global.System.Data.DataColumn
        
        Private columnVendorName As Global.System.Data.DataColumn
        
        Private columnVendorStatusID As Global.System.Data.DataColumn
        
        Private columnVendorAuthorizationStartDate As Global.System.Data.DataColumn
        
        Private columnVendorAuthorizationEndDate As Global.System.Data.DataColumn
        
        Private columnPeerGroupID As Global.System.Data.DataColumn
        
        Private columnAbove50PctVendorCode As Global.System.Data.DataColumn
        
        Private columnVendorTypeID As Global.System.Data.DataColumn
        
        Private columnCorporationID As Global.System.Data.DataColumn
        
        Private columnFederalTaxID As Global.System.Data.DataColumn
        
        Private columnVendorPrimaryPhoneNumber As Global.System.Data.DataColumn
        
        Private columnVendorSecondaryPhoneNumber As Global.System.Data.DataColumn
        
        Private columnVendorContactFirstName As Global.System.Data.DataColumn
        
        Private columnVendorContactLastName As Global.System.Data.DataColumn
        
        Private columnVendorContactMiddleName As Global.System.Data.DataColumn
        
        Private columnVendorContactEmailAddress As Global.System.Data.DataColumn
        
        Private columnVendorContactDateOfBirth As Global.System.Data.DataColumn
        
        Private columnVendorPhysicalStreetAddressLine1 As Global.System.Data.DataColumn
        
        Private columnVendorPhysicalStreetAddressLine2 As Global.System.Data.DataColumn
        
        Private columnVendorPhysicalCity As Global.System.Data.DataColumn
        
        Private columnVendorPhysicalStateAbbreviation As Global.System.Data.DataColumn
        
        Private columnVendorPhysicalZipCode As Global.System.Data.DataColumn
        
        Private columnVendorMailingStreetAddressLine1 As Global.System.Data.DataColumn
        
        Private columnVendorMailingStreetAddressLine2 As Global.System.Data.DataColumn
        
        Private columnVendorMailingCity As Global.System.Data.DataColumn
        
        Private columnVendorMailingStateAbbreviation As Global.System.Data.DataColumn
        
        Private columnVendorMailingZipCode As Global.System.Data.DataColumn
        
        Private columnBankName As Global.System.Data.DataColumn
        
        Private columnABARoutingTransitNumber As Global.System.Data.DataColumn
        
        Private columnBankAccountNumber As Global.System.Data.DataColumn
        
        Private columnBankingAccountTypeID As Global.System.Data.DataColumn
        
        Private columnLocalAgencyID As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Private Sub InitClass()
            Me.columnVendorID = New Global.System.Data.DataColumn("VendorID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorID)
            Me.columnVendorName = New Global.System.Data.DataColumn("VendorName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorName)
            Me.columnVendorStatusID = New Global.System.Data.DataColumn("VendorStatusID", GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorStatusID)
            Me.columnVendorAuthorizationStartDate = New Global.System.Data.DataColumn("VendorAuthorizationStartDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorAuthorizationStartDate)
            Me.columnVendorAuthorizationEndDate = New Global.System.Data.DataColumn("VendorAuthorizationEndDate", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorAuthorizationEndDate)
            Me.columnPeerGroupID = New Global.System.Data.DataColumn("PeerGroupID", GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPeerGroupID)
            Me.columnAbove50PctVendorCode = New Global.System.Data.DataColumn("Above50PctVendorCode", GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAbove50PctVendorCode)
            Me.columnVendorTypeID = New Global.System.Data.DataColumn("VendorTypeID", GetType(Short), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorTypeID)
            Me.columnCorporationID = New Global.System.Data.DataColumn("CorporationID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationID)
            Me.columnFederalTaxID = New Global.System.Data.DataColumn("FederalTaxID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFederalTaxID)
            Me.columnVendorPrimaryPhoneNumber = New Global.System.Data.DataColumn("VendorPrimaryPhoneNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPrimaryPhoneNumber)
            Me.columnVendorSecondaryPhoneNumber = New Global.System.Data.DataColumn("VendorSecondaryPhoneNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorSecondaryPhoneNumber)
            Me.columnVendorContactFirstName = New Global.System.Data.DataColumn("VendorContactFirstName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorContactFirstName)
            Me.columnVendorContactLastName = New Global.System.Data.DataColumn("VendorContactLastName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorContactLastName)
            Me.columnVendorContactMiddleName = New Global.System.Data.DataColumn("VendorContactMiddleName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorContactMiddleName)
            Me.columnVendorContactEmailAddress = New Global.System.Data.DataColumn("VendorContactEmailAddress", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorContactEmailAddress)
            Me.columnVendorContactDateOfBirth = New Global.System.Data.DataColumn("VendorContactDateOfBirth", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorContactDateOfBirth)
            Me.columnVendorPhysicalStreetAddressLine1 = New Global.System.Data.DataColumn("VendorPhysicalStreetAddressLine1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPhysicalStreetAddressLine1)
            Me.columnVendorPhysicalStreetAddressLine2 = New Global.System.Data.DataColumn("VendorPhysicalStreetAddressLine2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPhysicalStreetAddressLine2)
            Me.columnVendorPhysicalCity = New Global.System.Data.DataColumn("VendorPhysicalCity", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPhysicalCity)
            Me.columnVendorPhysicalStateAbbreviation = New Global.System.Data.DataColumn("VendorPhysicalStateAbbreviation", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPhysicalStateAbbreviation)
            Me.columnVendorPhysicalZipCode = New Global.System.Data.DataColumn("VendorPhysicalZipCode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorPhysicalZipCode)
            Me.columnVendorMailingStreetAddressLine1 = New Global.System.Data.DataColumn("VendorMailingStreetAddressLine1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorMailingStreetAddressLine1)
            Me.columnVendorMailingStreetAddressLine2 = New Global.System.Data.DataColumn("VendorMailingStreetAddressLine2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorMailingStreetAddressLine2)
            Me.columnVendorMailingCity = New Global.System.Data.DataColumn("VendorMailingCity", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorMailingCity)
            Me.columnVendorMailingStateAbbreviation = New Global.System.Data.DataColumn("VendorMailingStateAbbreviation", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorMailingStateAbbreviation)
            Me.columnVendorMailingZipCode = New Global.System.Data.DataColumn("VendorMailingZipCode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVendorMailingZipCode)
            Me.columnBankName = New Global.System.Data.DataColumn("BankName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBankName)
            Me.columnABARoutingTransitNumber = New Global.System.Data.DataColumn("ABARoutingTransitNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnABARoutingTransitNumber)
            Me.columnBankAccountNumber = New Global.System.Data.DataColumn("BankAccountNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBankAccountNumber)
            Me.columnBankingAccountTypeID = New Global.System.Data.DataColumn("BankingAccountTypeID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBankingAccountTypeID)
            Me.columnLocalAgencyID = New Global.System.Data.DataColumn("LocalAgencyID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLocalAgencyID)
            Me.columnVendorAuthorizationEndDate.AllowDBNull = false
            Me.columnPeerGroupID.AllowDBNull = false
            Me.columnAbove50PctVendorCode.AllowDBNull = false
            Me.columnVendorTypeID.AllowDBNull = false
            Me.columnFederalTaxID.AllowDBNull = false
            Me.columnVendorPrimaryPhoneNumber.AllowDBNull = false
            Me.columnVendorContactFirstName.AllowDBNull = false
            Me.columnVendorContactLastName.AllowDBNull = false
            Me.columnVendorPhysicalStreetAddressLine1.AllowDBNull = false
            Me.columnVendorPhysicalCity.AllowDBNull = false
            Me.columnVendorPhysicalStateAbbreviation.AllowDBNull = false
            Me.columnVendorPhysicalZipCode.AllowDBNull = false
            Me.columnVendorMailingStreetAddressLine1.AllowDBNull = false
            Me.columnVendorMailingCity.AllowDBNull = false
            Me.columnVendorMailingStateAbbreviation.AllowDBNull = false
            Me.columnVendorMailingZipCode.AllowDBNull = false
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Function NewWICVendorBatchFileRow() As WICVendorBatchFileRow
            Return CType(Me.NewRow,WICVendorBatchFileRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New WICVendorBatchFileRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(WICVendorBatchFileRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent WICVendorBatchFileRowChanged(Me, New WICVendorBatchFileRowChangeEvent(CType(e.Row,WICVendorBatchFileRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent WICVendorBatchFileRowChanging(Me, New WICVendorBatchFileRowChangeEvent(CType(e.Row,WICVendorBatchFileRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent WICVendorBatchFileRowDeleted(Me, New WICVendorBatchFileRowChangeEvent(CType(e.Row,WICVendorBatchFileRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent WICVendorBatchFileRowDeleting(Me, New WICVendorBatchFileRowChangeEvent(CType(e.Row,WICVendorBatchFileRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Sub RemoveWICVendorBatchFileRow(ByVal row As WICVendorBatchFileRow)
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
            attribute2.FixedValue = "WICVendorBatchFileDataTable"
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
    Partial Public Class WICCorporationBatchFileDataTable
        Inherits Global.System.Data.TypedTableBase(Of WICCorporationBatchFileRow)
        
        Private columnCorporationID As Global.System.Data.DataColumn
        
        Private columnCorporationName As Global.System.Data.DataColumn
        
        Private columnCorporationPrimaryPhoneNumber As Global.System.Data.DataColumn
        
        Private columnCorporationSecondaryPhoneNumber As Global.System.Data.DataColumn
        
        Private columnCorporationContactFirstName As Global.System.Data.DataColumn
        
        Private columnCorporationContactLastName As Global.System.Data.DataColumn
        
        Private columnCorporationContactMiddleName As Global.System.Data.DataColumn
        
        Private columnCorporationContactEmailAddress As Global.System.Data.DataColumn
        
        Private columnCorporationContactDateOfBirth As Global.System.Data.DataColumn
        
        Private columnCorporationMailingStreetAddressLine1 As Global.System.Data.DataColumn
        
        Private columnCorporationMailingStreetAddressLine2 As Global.System.Data.DataColumn
        
        Private columnCorporationMailingCity As Global.System.Data.DataColumn
        
        Private columnCorporationMailingStateAbbreviation As Global.System.Data.DataColumn
        
        Private columnCorporationMailingZipCode As Global.System.Data.DataColumn
        
        Private columnBankName As Global.System.Data.DataColumn
        
        Private columnABARoutingTransitNumber As Global.System.Data.DataColumn
        
        Private columnBankAccountNumber As Global.System.Data.DataColumn
        
        Private columnBankingAccountTypeID As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "WICCorporationBatchFile"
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
        Public ReadOnly Property CorporationIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationPrimaryPhoneNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationPrimaryPhoneNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationSecondaryPhoneNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationSecondaryPhoneNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationContactFirstNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationContactFirstName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationContactLastNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationContactLastName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationContactMiddleNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationContactMiddleName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationContactEmailAddressColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationContactEmailAddress
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationContactDateOfBirthColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationContactDateOfBirth
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationMailingStreetAddressLine1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationMailingStreetAddressLine1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationMailingStreetAddressLine2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationMailingStreetAddressLine2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationMailingCityColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationMailingCity
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationMailingStateAbbreviationColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationMailingStateAbbreviation
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property CorporationMailingZipCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCorporationMailingZipCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property BankNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBankName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property ABARoutingTransitNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnABARoutingTransitNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property BankAccountNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBankAccountNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property BankingAccountTypeIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnBankingAccountTypeID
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As WICCorporationBatchFileRow
            Get
                Return CType(Me.Rows(index),WICCorporationBatchFileRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event WICCorporationBatchFileRowChanging As WICCorporationBatchFileEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event WICCorporationBatchFileRowChanged As WICCorporationBatchFileEventHandler
        
    End Class
    
End Class
