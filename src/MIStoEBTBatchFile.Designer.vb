'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("MIStoEBTBatchFile"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class MIStoEBTBatchFile
    Inherits Global.System.Data.DataSet
    
    Private tableBatchFileHeader As BatchFileHeaderDataTable
    
    Private tableBatchConfirmationFileHeader As BatchConfirmationFileHeaderDataTable
    
    Private tableBatchConfirmationRejectedDetail As BatchConfirmationRejectedDetailDataTable
    
    Private tableCardChangeBatchFile As CardChangeBatchFileDataTable
    
    Private tableWICVendorBatchFile As WICVendorBatchFileDataTable
    
    Private tableWICCorporationBatchFile As WICCorporationBatchFileDataTable
    
    Private tableWICVendorOperationalActivationBatchFile As WICVendorOperationalActivationBatchFileDataTable
    
    Private tableCategorySubcategoryBatchFile As CategorySubcategoryBatchFileDataTable
    
    Private tableUpcPluNteBatchFile As UpcPluNteBatchFileDataTable
    
    Private tablePeerGroupNTEPriceObject As PeerGroupNTEPriceObjectDataTable
    
    Private tableRedemptionTransactionObject As RedemptionTransactionObjectDataTable
    
    Private tablePurchaseDetailObject As PurchaseDetailObjectDataTable
    
    Private tableRequestACHPayment As RequestACHPaymentDataTable
    
    Private tableDailyBenefitActivityBatchFile As DailyBenefitActivityBatchFileDataTable

    Private tableDailyBenefitActivity as DailyBenefitActivityDataTable

    Private tableDailyBenefitActivityDetailObject As DailyBenefitActivityDetailObjectDataTable
    
    Private relationUpcPluNteBatchFile_PeerGroupNTEPriceObject As Global.System.Data.DataRelation
    
    Private relationRedemptionTransactionObject_PurchaseDetailObject As Global.System.Data.DataRelation
    
    Private relationTest_DailyBenefitActivityBatchFile1 As Global.System.Data.DataRelation

    Private relationDailyBenefitActivityBatchFile1_DailyBenefitActivityDetailObject1 As Global.System.Data.DataRelation

    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("BatchFileHeader")) Is Nothing) Then
                MyBase.Tables.Add(New BatchFileHeaderDataTable(ds.Tables("BatchFileHeader")))
            End If
            If (Not (ds.Tables("BatchConfirmationFileHeader")) Is Nothing) Then
                MyBase.Tables.Add(New BatchConfirmationFileHeaderDataTable(ds.Tables("BatchConfirmationFileHeader")))
            End If
            If (Not (ds.Tables("BatchConfirmationRejectedDetail")) Is Nothing) Then
                MyBase.Tables.Add(New BatchConfirmationRejectedDetailDataTable(ds.Tables("BatchConfirmationRejectedDetail")))
            End If
            If (Not (ds.Tables("CardChangeBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New CardChangeBatchFileDataTable(ds.Tables("CardChangeBatchFile")))
            End If
            If (Not (ds.Tables("WICVendorBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New WICVendorBatchFileDataTable(ds.Tables("WICVendorBatchFile")))
            End If
            If (Not (ds.Tables("WICCorporationBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New WICCorporationBatchFileDataTable(ds.Tables("WICCorporationBatchFile")))
            End If
            If (Not (ds.Tables("WICVendorOperationalActivationBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New WICVendorOperationalActivationBatchFileDataTable(ds.Tables("WICVendorOperationalActivationBatchFile")))
            End If
            If (Not (ds.Tables("CategorySubcategoryBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New CategorySubcategoryBatchFileDataTable(ds.Tables("CategorySubcategoryBatchFile")))
            End If
            If (Not (ds.Tables("UpcPluNteBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New UpcPluNteBatchFileDataTable(ds.Tables("UpcPluNteBatchFile")))
            End If
            If (Not (ds.Tables("PeerGroupNTEPriceObject")) Is Nothing) Then
                MyBase.Tables.Add(New PeerGroupNTEPriceObjectDataTable(ds.Tables("PeerGroupNTEPriceObject")))
            End If
            If (Not (ds.Tables("RedemptionTransactionObject")) Is Nothing) Then
                MyBase.Tables.Add(New RedemptionTransactionObjectDataTable(ds.Tables("RedemptionTransactionObject")))
            End If
            If (Not (ds.Tables("PurchaseDetailObject")) Is Nothing) Then
                MyBase.Tables.Add(New PurchaseDetailObjectDataTable(ds.Tables("PurchaseDetailObject")))
            End If
            If (Not (ds.Tables("RequestACHPayment")) Is Nothing) Then
                MyBase.Tables.Add(New RequestACHPaymentDataTable(ds.Tables("RequestACHPayment")))
            End If
            If (Not (ds.Tables("DailyBenefitActivityBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New DailyBenefitActivityBatchFileDataTable(ds.Tables("DailyBenefitActivityBatchFile")))
            End If
            If (Not (ds.Tables("DailyBenefitActivity")) Is Nothing) Then
                MyBase.Tables.Add(New DailyBenefitActivityDataTable(ds.Tables("DailyBenefitActivity")))
            End If
            If (Not (ds.Tables("DailyBenefitActivityDetailObject")) Is Nothing) Then
                MyBase.Tables.Add(New DailyBenefitActivityDetailObjectDataTable(ds.Tables("DailyBenefitActivityDetailObject")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property BatchFileHeader() As BatchFileHeaderDataTable
        Get
            Return Me.tableBatchFileHeader
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property BatchConfirmationFileHeader() As BatchConfirmationFileHeaderDataTable
        Get
            Return Me.tableBatchConfirmationFileHeader
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property BatchConfirmationRejectedDetail() As BatchConfirmationRejectedDetailDataTable
        Get
            Return Me.tableBatchConfirmationRejectedDetail
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property CardChangeBatchFile() As CardChangeBatchFileDataTable
        Get
            Return Me.tableCardChangeBatchFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property WICVendorBatchFile() As WICVendorBatchFileDataTable
        Get
            Return Me.tableWICVendorBatchFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property WICCorporationBatchFile() As WICCorporationBatchFileDataTable
        Get
            Return Me.tableWICCorporationBatchFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property WICVendorOperationalActivationBatchFile() As WICVendorOperationalActivationBatchFileDataTable
        Get
            Return Me.tableWICVendorOperationalActivationBatchFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property CategorySubcategoryBatchFile() As CategorySubcategoryBatchFileDataTable
        Get
            Return Me.tableCategorySubcategoryBatchFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property UpcPluNteBatchFile() As UpcPluNteBatchFileDataTable
        Get
            Return Me.tableUpcPluNteBatchFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PeerGroupNTEPriceObject() As PeerGroupNTEPriceObjectDataTable
        Get
            Return Me.tablePeerGroupNTEPriceObject
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property RedemptionTransactionObject() As RedemptionTransactionObjectDataTable
        Get
            Return Me.tableRedemptionTransactionObject
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PurchaseDetailObject() As PurchaseDetailObjectDataTable
        Get
            Return Me.tablePurchaseDetailObject
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property RequestACHPayment() As RequestACHPaymentDataTable
        Get
            Return Me.tableRequestACHPayment
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DailyBenefitActivityBatchFile() As DailyBenefitActivityBatchFileDataTable
        Get
            Return Me.tableDailyBenefitActivityBatchFile
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DailyBenefitActivity() As DailyBenefitActivityDataTable
        Get
            Return Me.tableDailyBenefitActivity
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property DailyBenefitActivityDetailObject() As DailyBenefitActivityDetailObjectDataTable
        Get
            Return Me.tableDailyBenefitActivityDetailObject
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As MIStoEBTBatchFile = CType(MyBase.Clone,MIStoEBTBatchFile)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("BatchFileHeader")) Is Nothing) Then
                MyBase.Tables.Add(New BatchFileHeaderDataTable(ds.Tables("BatchFileHeader")))
            End If
            If (Not (ds.Tables("BatchConfirmationFileHeader")) Is Nothing) Then
                MyBase.Tables.Add(New BatchConfirmationFileHeaderDataTable(ds.Tables("BatchConfirmationFileHeader")))
            End If
            If (Not (ds.Tables("BatchConfirmationRejectedDetail")) Is Nothing) Then
                MyBase.Tables.Add(New BatchConfirmationRejectedDetailDataTable(ds.Tables("BatchConfirmationRejectedDetail")))
            End If
            If (Not (ds.Tables("CardChangeBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New CardChangeBatchFileDataTable(ds.Tables("CardChangeBatchFile")))
            End If
            If (Not (ds.Tables("WICVendorBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New WICVendorBatchFileDataTable(ds.Tables("WICVendorBatchFile")))
            End If
            If (Not (ds.Tables("WICCorporationBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New WICCorporationBatchFileDataTable(ds.Tables("WICCorporationBatchFile")))
            End If
            If (Not (ds.Tables("WICVendorOperationalActivationBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New WICVendorOperationalActivationBatchFileDataTable(ds.Tables("WICVendorOperationalActivationBatchFile")))
            End If
            If (Not (ds.Tables("CategorySubcategoryBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New CategorySubcategoryBatchFileDataTable(ds.Tables("CategorySubcategoryBatchFile")))
            End If
            If (Not (ds.Tables("UpcPluNteBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New UpcPluNteBatchFileDataTable(ds.Tables("UpcPluNteBatchFile")))
            End If
            If (Not (ds.Tables("PeerGroupNTEPriceObject")) Is Nothing) Then
                MyBase.Tables.Add(New PeerGroupNTEPriceObjectDataTable(ds.Tables("PeerGroupNTEPriceObject")))
            End If
            If (Not (ds.Tables("RedemptionTransactionObject")) Is Nothing) Then
                MyBase.Tables.Add(New RedemptionTransactionObjectDataTable(ds.Tables("RedemptionTransactionObject")))
            End If
            If (Not (ds.Tables("PurchaseDetailObject")) Is Nothing) Then
                MyBase.Tables.Add(New PurchaseDetailObjectDataTable(ds.Tables("PurchaseDetailObject")))
            End If
            If (Not (ds.Tables("RequestACHPayment")) Is Nothing) Then
                MyBase.Tables.Add(New RequestACHPaymentDataTable(ds.Tables("RequestACHPayment")))
            End If
            If (Not (ds.Tables("DailyBenefitActivityBatchFile")) Is Nothing) Then
                MyBase.Tables.Add(New DailyBenefitActivityBatchFileDataTable(ds.Tables("DailyBenefitActivityBatchFile")))
            End If
            If (Not (ds.Tables("DailyBenefitActivity")) Is Nothing) Then
                MyBase.Tables.Add(New DailyBenefitActivityDataTable(ds.Tables("DailyBenefitActivity")))
            End If
            If (Not (ds.Tables("DailyBenefitActivityDetailObject")) Is Nothing) Then
                MyBase.Tables.Add(New DailyBenefitActivityDetailObjectDataTable(ds.Tables("DailyBenefitActivityDetailObject")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "15.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableBatchFileHeader = CType(MyBase.Tables("BatchFileHeader"),BatchFileHeaderDataTable)
        If (initTable = true) Then
            If (Not (Me.tableBatchFileHeader) Is Nothing) Then
                Me.tableBatchFileHeader.InitVars
            End If
        End If
        Me.tableBatchConfirmationFileHeader = CType(MyBase.Tables("BatchConfirmationFileHeader"),BatchConfirmationFileHeaderDataTable)
        If (initTable = true) Then
            If (Not (Me.tableBatchConfirmationFileHeader) Is Nothing) Then
                Me.tableBatchConfirmationFileHeader.InitVars
            End If
        End If
        Me.tableBatchConfirmationRejectedDetail = CType(MyBase.Tables("BatchConfirmationRejectedDetail"),BatchConfirmationRejectedDetailDataTable)
        If (initTable = true) Then
            If (Not (Me.tableBatchConfirmationRejectedDetail) Is Nothing) Then
                Me.tableBatchConfirmationRejectedDetail.InitVars
            End If
        End If
        Me.tableCardChangeBatchFile = CType(MyBase.Tables("CardChangeBatchFile"),CardChangeBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCardChangeBatchFile) Is Nothing) Then
                Me.tableCardChangeBatchFile.InitVars
            End If
        End If
        Me.tableWICVendorBatchFile = CType(MyBase.Tables("WICVendorBatchFile"),WICVendorBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableWICVendorBatchFile) Is Nothing) Then
                Me.tableWICVendorBatchFile.InitVars
            End If
        End If
        Me.tableWICCorporationBatchFile = CType(MyBase.Tables("WICCorporationBatchFile"),WICCorporationBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableWICCorporationBatchFile) Is Nothing) Then
                Me.tableWICCorporationBatchFile.InitVars
            End If
        End If
        Me.tableWICVendorOperationalActivationBatchFile = CType(MyBase.Tables("WICVendorOperationalActivationBatchFile"),WICVendorOperationalActivationBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableWICVendorOperationalActivationBatchFile) Is Nothing) Then
                Me.tableWICVendorOperationalActivationBatchFile.InitVars
            End If
        End If
        Me.tableCategorySubcategoryBatchFile = CType(MyBase.Tables("CategorySubcategoryBatchFile"),CategorySubcategoryBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCategorySubcategoryBatchFile) Is Nothing) Then
                Me.tableCategorySubcategoryBatchFile.InitVars
            End If
        End If
        Me.tableUpcPluNteBatchFile = CType(MyBase.Tables("UpcPluNteBatchFile"),UpcPluNteBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableUpcPluNteBatchFile) Is Nothing) Then
                Me.tableUpcPluNteBatchFile.InitVars
            End If
        End If
        Me.tablePeerGroupNTEPriceObject = CType(MyBase.Tables("PeerGroupNTEPriceObject"),PeerGroupNTEPriceObjectDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePeerGroupNTEPriceObject) Is Nothing) Then
                Me.tablePeerGroupNTEPriceObject.InitVars
            End If
        End If
        Me.tableRedemptionTransactionObject = CType(MyBase.Tables("RedemptionTransactionObject"),RedemptionTransactionObjectDataTable)
        If (initTable = true) Then
            If (Not (Me.tableRedemptionTransactionObject) Is Nothing) Then
                Me.tableRedemptionTransactionObject.InitVars
            End If
        End If
        Me.tablePurchaseDetailObject = CType(MyBase.Tables("PurchaseDetailObject"),PurchaseDetailObjectDataTable)
        If (initTable = true) Then
            If (Not (Me.tablePurchaseDetailObject) Is Nothing) Then
                Me.tablePurchaseDetailObject.InitVars
            End If
        End If
        Me.tableRequestACHPayment = CType(MyBase.Tables("RequestACHPayment"),RequestACHPaymentDataTable)
        If (initTable = true) Then
            If (Not (Me.tableRequestACHPayment) Is Nothing) Then
                Me.tableRequestACHPayment.InitVars
            End If
        End If
        Me.tableDailyBenefitActivityBatchFile = CType(MyBase.Tables("DailyBenefitActivityBatchFile"),DailyBenefitActivityBatchFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDailyBenefitActivityBatchFile) Is Nothing) Then
                Me.tableDailyBenefitActivityBatchFile.InitVars
            End If
        End If

        Me.tableDailyBenefitActivity = CType(MyBase.Tables("DailyBenefitActivity"),DailyBenefitActivityDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDailyBenefitActivity) Is Nothing) Then
                Me.tableDailyBenefitActivity.InitVars
            End If
        End If

        Me.tableDailyBenefitActivityDetailObject = CType(MyBase.Tables("DailyBenefitActivityDetailObject"),DailyBenefitActivityDetailObjectDataTable)
        If (initTable = true) Then
            If (Not (Me.tableDailyBenefitActivityDetailObject) Is Nothing) Then
                Me.tableDailyBenefitActivityDetailObject.InitVars
            End If
        End If
        Me.relationUpcPluNteBatchFile_PeerGroupNTEPriceObject = Me.Relations("UpcPluNteBatchFile_PeerGroupNTEPriceObject")
        Me.relationRedemptionTransactionObject_PurchaseDetailObject = Me.Relations("RedemptionTransactionObject_PurchaseDetailObject")
        Me.relationTest_DailyBenefitActivityBatchFile1 = Me.Relations("Test_DailyBenefitActivityBatchFile1")
        Me.relationDailyBenefitActivityBatchFile1_DailyBenefitActivityDetailObject1 = Me.Relations("DailyBenefitActivityBatchFile1_DailyBenefitActivityDetailObject1")
    End Sub
    
End Class
