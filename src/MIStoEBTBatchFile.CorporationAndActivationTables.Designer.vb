Partial Public Class MIStoEBTBatchFile
    Inherits Global.System.Data.DataSet
    
    Partial Public Class WICCorporationBatchFileDataTable
        Inherits Global.System.Data.TypedTableBase(Of WICCorporationBatchFileRow)
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event WICCorporationBatchFileRowDeleting As WICCorporationBatchFileEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event WICCorporationBatchFileRowDeleted As WICCorporationBatchFileEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Overloads Sub AddWICCorporationBatchFileRow(ByVal row As WICCorporationBatchFileRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Overloads Function AddWICCorporationBatchFileRow( _
                    ByVal CorporationID As Long,  _
                    ByVal CorporationName As String,  _
                    ByVal CorporationPrimaryPhoneNumber As String,  _
                    ByVal CorporationSecondaryPhoneNumber As String,  _
                    ByVal CorporationContactFirstName As String,  _
                    ByVal CorporationContactLastName As String,  _
                    ByVal CorporationContactMiddleName As String,  _
                    ByVal CorporationContactEmailAddress As String,  _
                    ByVal CorporationContactDateOfBirth As String,  _
                    ByVal CorporationMailingStreetAddressLine1 As String,  _
                    ByVal CorporationMailingStreetAddressLine2 As String,  _
                    ByVal CorporationMailingCity As String,  _
                    ByVal CorporationMailingStateAbbreviation As String,  _
                    ByVal CorporationMailingZipCode As String,  _
                    ByVal BankName As String,  _
                    ByVal ABARoutingTransitNumber As String,  _
                    ByVal BankAccountNumber As String,  _
                    ByVal BankingAccountTypeID As String) As WICCorporationBatchFileRow
            Dim rowWICCorporationBatchFileRow As WICCorporationBatchFileRow = CType(Me.NewRow,WICCorporationBatchFileRow)
            Dim columnValuesArray() As Object = New Object() {CorporationID, CorporationName, CorporationPrimaryPhoneNumber, CorporationSecondaryPhoneNumber, CorporationContactFirstName, CorporationContactLastName, CorporationContactMiddleName, CorporationContactEmailAddress, CorporationContactDateOfBirth, CorporationMailingStreetAddressLine1, CorporationMailingStreetAddressLine2, CorporationMailingCity, CorporationMailingStateAbbreviation, CorporationMailingZipCode, BankName, ABARoutingTransitNumber, BankAccountNumber, BankingAccountTypeID}
            rowWICCorporationBatchFileRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowWICCorporationBatchFileRow)
            Return rowWICCorporationBatchFileRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As WICCorporationBatchFileDataTable = CType(MyBase.Clone,WICCorporationBatchFileDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New WICCorporationBatchFileDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnCorporationID = MyBase.Columns("CorporationID")
            Me.columnCorporationName = MyBase.Columns("CorporationName")
            Me.columnCorporationPrimaryPhoneNumber = MyBase.Columns("CorporationPrimaryPhoneNumber")
            Me.columnCorporationSecondaryPhoneNumber = MyBase.Columns("CorporationSecondaryPhoneNumber")
            Me.columnCorporationContactFirstName = MyBase.Columns("CorporationContactFirstName")
            Me.columnCorporationContactLastName = MyBase.Columns("CorporationContactLastName")
            Me.columnCorporationContactMiddleName = MyBase.Columns("CorporationContactMiddleName")
            Me.columnCorporationContactEmailAddress = MyBase.Columns("CorporationContactEmailAddress")
            Me.columnCorporationContactDateOfBirth = MyBase.Columns("CorporationContactDateOfBirth")
            Me.columnCorporationMailingStreetAddressLine1 = MyBase.Columns("CorporationMailingStreetAddressLine1")
            Me.columnCorporationMailingStreetAddressLine2 = MyBase.Columns("CorporationMailingStreetAddressLine2")
            Me.columnCorporationMailingCity = MyBase.Columns("CorporationMailingCity")
            Me.columnCorporationMailingStateAbbreviation = MyBase.Columns("CorporationMailingStateAbbreviation")
            Me.columnCorporationMailingZipCode = MyBase.Columns("CorporationMailingZipCode")
            Me.columnBankName = MyBase.Columns("BankName")
            Me.columnABARoutingTransitNumber = MyBase.Columns("ABARoutingTransitNumber")
            Me.columnBankAccountNumber = MyBase.Columns("BankAccountNumber")
            Me.columnBankingAccountTypeID = MyBase.Columns("BankingAccountTypeID")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Private Sub InitClass()
            Me.columnCorporationID = New Global.System.Data.DataColumn("CorporationID", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationID)
            Me.columnCorporationName = New Global.System.Data.DataColumn("CorporationName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationName)
            Me.columnCorporationPrimaryPhoneNumber = New Global.System.Data.DataColumn("CorporationPrimaryPhoneNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationPrimaryPhoneNumber)
            Me.columnCorporationSecondaryPhoneNumber = New Global.System.Data.DataColumn("CorporationSecondaryPhoneNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationSecondaryPhoneNumber)
            Me.columnCorporationContactFirstName = New Global.System.Data.DataColumn("CorporationContactFirstName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationContactFirstName)
            Me.columnCorporationContactLastName = New Global.System.Data.DataColumn("CorporationContactLastName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationContactLastName)
            Me.columnCorporationContactMiddleName = New Global.System.Data.DataColumn("CorporationContactMiddleName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationContactMiddleName)
            Me.columnCorporationContactEmailAddress = New Global.System.Data.DataColumn("CorporationContactEmailAddress", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationContactEmailAddress)
            Me.columnCorporationContactDateOfBirth = New Global.System.Data.DataColumn("CorporationContactDateOfBirth", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationContactDateOfBirth)
            Me.columnCorporationMailingStreetAddressLine1 = New Global.System.Data.DataColumn("CorporationMailingStreetAddressLine1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationMailingStreetAddressLine1)
            Me.columnCorporationMailingStreetAddressLine2 = New Global.System.Data.DataColumn("CorporationMailingStreetAddressLine2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationMailingStreetAddressLine2)
            Me.columnCorporationMailingCity = New Global.System.Data.DataColumn("CorporationMailingCity", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationMailingCity)
            Me.columnCorporationMailingStateAbbreviation = New Global.System.Data.DataColumn("CorporationMailingStateAbbreviation", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationMailingStateAbbreviation)
            Me.columnCorporationMailingZipCode = New Global.System.Data.DataColumn("CorporationMailingZipCode", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCorporationMailingZipCode)
            Me.columnBankName = New Global.System.Data.DataColumn("BankName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBankName)
            Me.columnABARoutingTransitNumber = New Global.System.Data.DataColumn("ABARoutingTransitNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnABARoutingTransitNumber)
            Me.columnBankAccountNumber = New Global.System.Data.DataColumn("BankAccountNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBankAccountNumber)
            Me.columnBankingAccountTypeID = New Global.System.Data.DataColumn("BankingAccountTypeID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnBankingAccountTypeID)
            Me.columnCorporationID.AllowDBNull = false
            Me.columnCorporationName.AllowDBNull = false
            Me.columnCorporationPrimaryPhoneNumber.AllowDBNull = false
            Me.columnCorporationContactFirstName.AllowDBNull = false
            Me.columnCorporationContactLastName.AllowDBNull = false
            Me.columnCorporationMailingStreetAddressLine1.AllowDBNull = false
            Me.columnCorporationMailingCity.AllowDBNull = false
            Me.columnCorporationMailingStateAbbreviation.AllowDBNull = false
            Me.columnCorporationMailingZipCode.AllowDBNull = false
            Me.ExtendedProperties.Add("Generator_RowEvHandlerName", "WICCorporationBatchFileEventHandler")
            Me.ExtendedProperties.Add("Generator_UserTableName", "WICCorporationBatchFile")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Function NewWICCorporationBatchFileRow() As WICCorporationBatchFileRow
            Return CType(Me.NewRow,WICCorporationBatchFileRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New WICCorporationBatchFileRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(WICCorporationBatchFileRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.WICCorporationBatchFileRowChangedEvent) Is Nothing) Then
                RaiseEvent WICCorporationBatchFileRowChanged(Me, New WICCorporationBatchFileRowChangeEvent(CType(e.Row,WICCorporationBatchFileRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.WICCorporationBatchFileRowChangingEvent) Is Nothing) Then
                RaiseEvent WICCorporationBatchFileRowChanging(Me, New WICCorporationBatchFileRowChangeEvent(CType(e.Row,WICCorporationBatchFileRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.WICCorporationBatchFileRowDeletedEvent) Is Nothing) Then
                RaiseEvent WICCorporationBatchFileRowDeleted(Me, New WICCorporationBatchFileRowChangeEvent(CType(e.Row,WICCorporationBatchFileRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.WICCorporationBatchFileRowDeletingEvent) Is Nothing) Then
                RaiseEvent WICCorporationBatchFileRowDeleting(Me, New WICCorporationBatchFileRowChangeEvent(CType(e.Row,WICCorporationBatchFileRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Sub RemoveWICCorporationBatchFileRow(ByVal row As WICCorporationBatchFileRow)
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
            attribute2.FixedValue = "WICCorporationBatchFileDataTable"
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
    Partial Public Class WICVendorOperationalActivationBatchFileDataTable
        Inherits Global.System.Data.TypedTableBase(Of WICVendorOperationalActivationBatchFileRow)
        
        Private columnVendorID As Global.System.Data.DataColumn
        
        Private columnVendorOperationalActivationCode As Global.System.Data.DataColumn
        
        Private columnVendorOperationalActivationEffectiveStartDate As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "WICVendorOperationalActivationBatchFile"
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
        Public ReadOnly Property VendorIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVendorID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property VendorOperationalActivationCodeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVendorOperationalActivationCode
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public ReadOnly Property VendorOperationalActivationEffectiveStartDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnVendorOperationalActivationEffectiveStartDate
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As WICVendorOperationalActivationBatchFileRow
            Get
                Return CType(Me.Rows(index),WICVendorOperationalActivationBatchFileRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event WICVendorOperationalActivationBatchFileRowChanging As WICVendorOperationalActivationBatchFileRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
        Public Event WICVendorOperationalActivationBatchFileRowChanged As WICVendorOperationalActivationBatchFileRowChangeEventHandler
        
    End Class
    
End Class
