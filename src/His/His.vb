' Holds plain data classes that System.Xml.Serialization maps to and from XML in one shared
' namespace; they carry no logic beyond field-backed properties. wicResult wraps a single
' inputParms holding a string identifier and an integer county. wicResultResponse wraps one
' wsResults, which carries a county code, a message, a search id and repeated outresults elements.
' Each outResults holds status entries, one demographics record, and repeated address, contact,
' risk, nutrition, assessment, lab and appointment records. Nothing is parsed or checked on the
' way in, and every scalar except county stays a string, so callers own all format and range
' checks.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace His

''' <summary>
''' XmlRoot puts this type's top element in the same namespace as its nested types, so an
''' XmlSerializer built for wicResult reads and writes a fully namespaced document;
''' wicResultResponse is the only other type here given this attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/"), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://webservice.wic.his.state.com/", IsNullable:=False)> _
Public Class wicResult

    ''' <summary>
    ''' A single object rather than an array, so the XML holds one inParm element; when that element
    ''' is absent on read, the field stays Nothing, and a Nothing value is left out on write.
    ''' </summary>
    Private inParmField As inputParms

    ''' <summary>
    ''' The XML element name is taken from this property name, so renaming the property changes the
    ''' wire format; after a rename, an incoming inParm element would no longer match, the
    ''' serializer would skip it, and the property would stay Nothing.
    ''' </summary>
    Public Property inParm() As inputParms
        Get
            Return Me.inParmField
        End Get
        Set(ByVal value As inputParms)
            Me.inParmField = value
        End Set
    End Property
End Class

''' <summary>
''' Has no XmlRoot, so its namespace comes only from XmlType, and it normally appears nested as the
''' inParm element of wicResult rather than as a document of its own.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class inputParms

    ''' <summary>
    ''' Accepts any text, including Nothing or an empty string, and stores it as given; no length,
    ''' pattern or trimming is applied here.
    ''' </summary>
    Private cndsIdField As String

    ''' <summary>
    ''' The only scalar in this file not held as a string. As a value type it starts at 0, stays 0
    ''' when the county element is missing, and text that is not a valid integer, such as 12a, makes
    ''' deserialization throw instead of loading.
    ''' </summary>
    Private countyField As Integer

    Public Property cndsId() As String
        Get
            Return Me.cndsIdField
        End Get
        Set(ByVal value As String)
            Me.cndsIdField = value
        End Set
    End Property

    ''' <summary>
    ''' With no companion flag property, the serializer always writes this element, so an object
    ''' whose county was never set goes out with county 0, and a reader cannot tell that from an
    ''' explicit 0.
    ''' </summary>
    Public Property county() As Integer
        Get
            Return Me.countyField
        End Get
        Set(ByVal value As Integer)
            Me.countyField = value
        End Set
    End Property
End Class

''' <summary>
''' One appointment entry. outResults holds these as repeated appointmentsxtimes elements, so one
''' result can carry zero, one or many of them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class appointmentsxtimes

    ''' <summary>
    ''' Date, time and weekday are three independent strings. Nothing ties them together, so a date
    ''' and a dayOfTheWeek that name different days both load unchanged.
    ''' </summary>
    Private dateField As String

    Private timeField As String

    Private dayOfTheWeekField As String

    Private statusField As String

    Private noteField As String

    ''' <summary>
    ''' The brackets escape the VB keyword Date. The serializer uses the bare name, so the XML
    ''' element is date, and code in this project reads the value through the bracketed property.
    ''' </summary>
    Public Property [date]() As String
        Get
            Return Me.dateField
        End Get
        Set(ByVal value As String)
            Me.dateField = value
        End Set
    End Property

    ''' <summary>
    ''' Any time format the sender uses is kept as text; converting it to a time value and handling
    ''' failures is left to the caller.
    ''' </summary>
    Public Property time() As String
        Get
            Return Me.timeField
        End Get
        Set(ByVal value As String)
            Me.timeField = value
        End Set
    End Property

    Public Property dayOfTheWeek() As String
        Get
            Return Me.dayOfTheWeekField
        End Get
        Set(ByVal value As String)
            Me.dayOfTheWeekField = value
        End Set
    End Property

    ''' <summary>
    ''' This string property and the status class below share only a name. Inside this type, status
    ''' refers to the property, so code here that needs the class must qualify it.
    ''' </summary>
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = value
        End Set
    End Property

    ''' <summary>
    ''' Free text with no length limit; Nothing on write omits the note element, and a missing
    ''' element on read leaves the property Nothing.
    ''' </summary>
    Public Property note() As String
        Get
            Return Me.noteField
        End Get
        Set(ByVal value As String)
            Me.noteField = value
        End Set
    End Property
End Class

''' <summary>
''' Groups four in-house results, each followed by its own collection date string, so every result
''' and its date travel together as text inside one inhouselabtstrslts element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class inhouselabtstrslts

    ''' <summary>
    ''' Result values are strings, so a reading such as 12.5 stays the text 12.5; any numeric
    ''' comparison or unit handling needs the caller to parse it first, and the parse can fail on
    ''' empty or non-numeric input.
    ''' </summary>
    Private hemoglobinField As String

    ''' <summary>
    ''' Each collection date belongs to the value declared just before it; setting a value without
    ''' its date, or the reverse, is allowed, and the object does not enforce the pairing.
    ''' </summary>
    Private hemoglobincollectdateField As String

    Private hematocritField As String

    Private hematocritcollectdateField As String

    Private cholesterolField As String

    Private cholesterolcollectdateField As String

    Private hbalcField As String

    Private hbalccollectdateField As String

    Public Property hemoglobin() As String
        Get
            Return Me.hemoglobinField
        End Get
        Set(ByVal value As String)
            Me.hemoglobinField = value
        End Set
    End Property

    Public Property hemoglobincollectdate() As String
        Get
            Return Me.hemoglobincollectdateField
        End Get
        Set(ByVal value As String)
            Me.hemoglobincollectdateField = value
        End Set
    End Property

    Public Property hematocrit() As String
        Get
            Return Me.hematocritField
        End Get
        Set(ByVal value As String)
            Me.hematocritField = value
        End Set
    End Property

    Public Property hematocritcollectdate() As String
        Get
            Return Me.hematocritcollectdateField
        End Get
        Set(ByVal value As String)
            Me.hematocritcollectdateField = value
        End Set
    End Property

    Public Property cholesterol() As String
        Get
            Return Me.cholesterolField
        End Get
        Set(ByVal value As String)
            Me.cholesterolField = value
        End Set
    End Property

    Public Property cholesterolcollectdate() As String
        Get
            Return Me.cholesterolcollectdateField
        End Get
        Set(ByVal value As String)
            Me.cholesterolcollectdateField = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same value-then-date layout as the three results above it, with hbalccollectdate
    ''' as its partner.
    ''' </summary>
    Public Property hbalc() As String
        Get
            Return Me.hbalcField
        End Get
        Set(ByVal value As String)
            Me.hbalcField = value
        End Set
    End Property

    Public Property hbalccollectdate() As String
        Get
            Return Me.hbalccollectdateField
        End Get
        Set(ByVal value As String)
            Me.hbalccollectdateField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds one result value and its collection date. outResults carries these as repeated
''' statelabtstrslts elements, so several readings can appear for one result.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class statelabtstrslts

    Private bloodleadField As String

    ''' <summary>
    ''' The XML element name is exactly loodleadcollectiondate, taken from the property name. An
    ''' incoming element under any other spelling is skipped, and this field then stays Nothing.
    ''' </summary>
    Private loodleadcollectiondateField As String

    ''' <summary>
    ''' Stored as raw text, so a reading keeps whatever units or qualifiers the sender placed in the
    ''' string.
    ''' </summary>
    Public Property bloodlead() As String
        Get
            Return Me.bloodleadField
        End Get
        Set(ByVal value As String)
            Me.bloodleadField = value
        End Set
    End Property

    Public Property loodleadcollectiondate() As String
        Get
            Return Me.loodleadcollectiondateField
        End Get
        Set(ByVal value As String)
            Me.loodleadcollectiondateField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds one physical assessment. It has two separate date strings, assessmentdate and
''' assessmentdatebp, each filled only from its own element; nothing copies one into the other when
''' either is missing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class generalphyassess

    Private assessmentdateField As String

    ''' <summary>
    ''' Height and weight have no unit fields, so the unit is whatever the sender wrote into the
    ''' text; callers must not assume one when converting.
    ''' </summary>
    Private heightField As String

    Private weightField As String

    Private diastolicbpField As String

    ''' <summary>
    ''' The element name is exactly systolicp, from the property name, and it sits beside
    ''' diastolicbp with no check that both are present together.
    ''' </summary>
    Private systolicpField As String

    Private assessmentdatebpField As String

    ''' <summary>
    ''' Remains Nothing when the element is absent; the object does not fall back to
    ''' assessmentdatebp in that case.
    ''' </summary>
    Public Property assessmentdate() As String
        Get
            Return Me.assessmentdateField
        End Get
        Set(ByVal value As String)
            Me.assessmentdateField = value
        End Set
    End Property

    Public Property height() As String
        Get
            Return Me.heightField
        End Get
        Set(ByVal value As String)
            Me.heightField = value
        End Set
    End Property

    Public Property weight() As String
        Get
            Return Me.weightField
        End Get
        Set(ByVal value As String)
            Me.weightField = value
        End Set
    End Property

    Public Property diastolicbp() As String
        Get
            Return Me.diastolicbpField
        End Get
        Set(ByVal value As String)
            Me.diastolicbpField = value
        End Set
    End Property

    Public Property systolicp() As String
        Get
            Return Me.systolicpField
        End Get
        Set(ByVal value As String)
            Me.systolicpField = value
        End Set
    End Property

    Public Property assessmentdatebp() As String
        Get
            Return Me.assessmentdatebpField
        End Get
        Set(ByVal value As String)
            Me.assessmentdatebpField = value
        End Set
    End Property
End Class

''' <summary>
''' Thirteen answer fields, all strings. Counts, frequencies and amounts arrive as text, so a value
''' such as 2 and a value such as two both load without error and need caller-side interpretation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class medicalobsevphynutrition

    ''' <summary>
    ''' Every property here follows the same rule: Nothing is omitted on write, and a missing
    ''' element leaves the property Nothing on read.
    ''' </summary>
    Private activitylevelField As String

    Private exercisefreqField As String

    Private hoursoftvschweekdayField As String

    Private hoursoftvtypweekdayField As String

    ''' <summary>
    ''' Kept separate from sodaamounteachtime; anything derived from the pair, such as a product of
    ''' the two, must be computed by the caller after parsing both.
    ''' </summary>
    Private sodatimedayField As String

    Private sodaamounteachtimeField As String

    Private sweetbvgdayField As String

    Private fastfoodfreqField As String

    Private chipsfreqField As String

    Private milkamtField As String

    ''' <summary>
    ''' Paired in meaning with milkamt only by name; either may be present without the other.
    ''' </summary>
    Private milktypeField As String

    Private vegiperdayField As String

    Private fruitsperdayField As String

    Public Property activitylevel() As String
        Get
            Return Me.activitylevelField
        End Get
        Set(ByVal value As String)
            Me.activitylevelField = value
        End Set
    End Property

    Public Property exercisefreq() As String
        Get
            Return Me.exercisefreqField
        End Get
        Set(ByVal value As String)
            Me.exercisefreqField = value
        End Set
    End Property

    Public Property hoursoftvschweekday() As String
        Get
            Return Me.hoursoftvschweekdayField
        End Get
        Set(ByVal value As String)
            Me.hoursoftvschweekdayField = value
        End Set
    End Property

    Public Property hoursoftvtypweekday() As String
        Get
            Return Me.hoursoftvtypweekdayField
        End Get
        Set(ByVal value As String)
            Me.hoursoftvtypweekdayField = value
        End Set
    End Property

    Public Property sodatimeday() As String
        Get
            Return Me.sodatimedayField
        End Get
        Set(ByVal value As String)
            Me.sodatimedayField = value
        End Set
    End Property

    Public Property sodaamounteachtime() As String
        Get
            Return Me.sodaamounteachtimeField
        End Get
        Set(ByVal value As String)
            Me.sodaamounteachtimeField = value
        End Set
    End Property

    Public Property sweetbvgday() As String
        Get
            Return Me.sweetbvgdayField
        End Get
        Set(ByVal value As String)
            Me.sweetbvgdayField = value
        End Set
    End Property

    Public Property fastfoodfreq() As String
        Get
            Return Me.fastfoodfreqField
        End Get
        Set(ByVal value As String)
            Me.fastfoodfreqField = value
        End Set
    End Property

    Public Property chipsfreq() As String
        Get
            Return Me.chipsfreqField
        End Get
        Set(ByVal value As String)
            Me.chipsfreqField = value
        End Set
    End Property

    Public Property milkamt() As String
        Get
            Return Me.milkamtField
        End Get
        Set(ByVal value As String)
            Me.milkamtField = value
        End Set
    End Property

    Public Property milktype() As String
        Get
            Return Me.milktypeField
        End Get
        Set(ByVal value As String)
            Me.milktypeField = value
        End Set
    End Property

    Public Property vegiperday() As String
        Get
            Return Me.vegiperdayField
        End Get
        Set(ByVal value As String)
            Me.vegiperdayField = value
        End Set
    End Property

    Public Property fruitsperday() As String
        Get
            Return Me.fruitsperdayField
        End Get
        Set(ByVal value As String)
            Me.fruitsperdayField = value
        End Set
    End Property
End Class

''' <summary>
''' Twenty-four string fields in one assessment record. Flags, counts and demographic answers all
''' stay text, so values such as Y, yes and 1 are stored exactly as sent and are not normalised
''' here.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class riskfactorinfo

    ''' <summary>
    ''' The date this record applies to; it is independent of generalphyassess.assessmentdate, and
    ''' the two are never compared or merged here.
    ''' </summary>
    Private assessmentdateField As String

    Private highbpField As String

    Private highcolesterolField As String

    Private diabetesField As String

    Private breastcancerhistoryField As String

    Private alcoholuseField As String

    Private cigaretteField As String

    Private othertobaccoField As String

    Private phisicalexerciseField As String

    Private seatbeltField As String

    Private fruitsvegetableField As String

    Private leadField As String

    Private asthmaField As String

    ''' <summary>
    ''' Separate from the weight and height in generalphyassess; one outResults can hold different
    ''' values in each, and this class does not reconcile them.
    ''' </summary>
    Private weightField As String

    Private heightField As String

    Private histfactorField As String

    ''' <summary>
    ''' Birth and child counts are strings, so arithmetic such as livebirths minus livingchild needs
    ''' parsing first, and it fails if either value is empty or non-numeric.
    ''' </summary>
    Private livebirthsField As String

    Private livingchildField As String

    Private fetaldeathField As String

    Private famsizeField As String

    ''' <summary>
    ''' Held as text, so any currency symbols, separators or ranges from the sender are kept, and a
    ''' numeric threshold check needs conversion by the caller.
    ''' </summary>
    Private famincomeField As String

    Private sponabortionField As String

    Private maritalstatField As String

    Private highestgradField As String

    Public Property assessmentdate() As String
        Get
            Return Me.assessmentdateField
        End Get
        Set(ByVal value As String)
            Me.assessmentdateField = value
        End Set
    End Property

    Public Property highbp() As String
        Get
            Return Me.highbpField
        End Get
        Set(ByVal value As String)
            Me.highbpField = value
        End Set
    End Property

    Public Property highcolesterol() As String
        Get
            Return Me.highcolesterolField
        End Get
        Set(ByVal value As String)
            Me.highcolesterolField = value
        End Set
    End Property

    Public Property diabetes() As String
        Get
            Return Me.diabetesField
        End Get
        Set(ByVal value As String)
            Me.diabetesField = value
        End Set
    End Property

    Public Property breastcancerhistory() As String
        Get
            Return Me.breastcancerhistoryField
        End Get
        Set(ByVal value As String)
            Me.breastcancerhistoryField = value
        End Set
    End Property

    Public Property alcoholuse() As String
        Get
            Return Me.alcoholuseField
        End Get
        Set(ByVal value As String)
            Me.alcoholuseField = value
        End Set
    End Property

    Public Property cigarette() As String
        Get
            Return Me.cigaretteField
        End Get
        Set(ByVal value As String)
            Me.cigaretteField = value
        End Set
    End Property

    Public Property othertobacco() As String
        Get
            Return Me.othertobaccoField
        End Get
        Set(ByVal value As String)
            Me.othertobaccoField = value
        End Set
    End Property

    Public Property phisicalexercise() As String
        Get
            Return Me.phisicalexerciseField
        End Get
        Set(ByVal value As String)
            Me.phisicalexerciseField = value
        End Set
    End Property

    Public Property seatbelt() As String
        Get
            Return Me.seatbeltField
        End Get
        Set(ByVal value As String)
            Me.seatbeltField = value
        End Set
    End Property

    Public Property fruitsvegetable() As String
        Get
            Return Me.fruitsvegetableField
        End Get
        Set(ByVal value As String)
            Me.fruitsvegetableField = value
        End Set
    End Property

    Public Property lead() As String
        Get
            Return Me.leadField
        End Get
        Set(ByVal value As String)
            Me.leadField = value
        End Set
    End Property

    Public Property asthma() As String
        Get
            Return Me.asthmaField
        End Get
        Set(ByVal value As String)
            Me.asthmaField = value
        End Set
    End Property

    Public Property weight() As String
        Get
            Return Me.weightField
        End Get
        Set(ByVal value As String)
            Me.weightField = value
        End Set
    End Property

    Public Property height() As String
        Get
            Return Me.heightField
        End Get
        Set(ByVal value As String)
            Me.heightField = value
        End Set
    End Property

    Public Property histfactor() As String
        Get
            Return Me.histfactorField
        End Get
        Set(ByVal value As String)
            Me.histfactorField = value
        End Set
    End Property

    Public Property livebirths() As String
        Get
            Return Me.livebirthsField
        End Get
        Set(ByVal value As String)
            Me.livebirthsField = value
        End Set
    End Property

    Public Property livingchild() As String
        Get
            Return Me.livingchildField
        End Get
        Set(ByVal value As String)
            Me.livingchildField = value
        End Set
    End Property

    Public Property fetaldeath() As String
        Get
            Return Me.fetaldeathField
        End Get
        Set(ByVal value As String)
            Me.fetaldeathField = value
        End Set
    End Property

    Public Property famsize() As String
        Get
            Return Me.famsizeField
        End Get
        Set(ByVal value As String)
            Me.famsizeField = value
        End Set
    End Property

    Public Property famincome() As String
        Get
            Return Me.famincomeField
        End Get
        Set(ByVal value As String)
            Me.famincomeField = value
        End Set
    End Property

    Public Property sponabortion() As String
        Get
            Return Me.sponabortionField
        End Get
        Set(ByVal value As String)
            Me.sponabortionField = value
        End Set
    End Property

    Public Property maritalstat() As String
        Get
            Return Me.maritalstatField
        End Get
        Set(ByVal value As String)
            Me.maritalstatField = value
        End Set
    End Property

    Public Property highestgrad() As String
        Get
            Return Me.highestgradField
        End Get
        Set(ByVal value As String)
            Me.highestgradField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class clientcontactinfo

    ''' <summary>
    ''' A contact record that carries its own address fields inline rather than reusing one of the
    ''' address classes, so the address code below does not apply to it.
    ''' </summary>
    Private contactnameField As String

    Private relationshipField As String

    ''' <summary>
    ''' The start of the relationship, as a date string; no ordering against other dates in the
    ''' record is checked.
    ''' </summary>
    Private relationstartdateField As String

    ''' <summary>
    ''' Phone numbers stay text, so leading zeros, dashes and extensions survive exactly as sent.
    ''' </summary>
    Private homephoneField As String

    Private workphoneField As String

    Private street1Field As String

    Private street2Field As String

    Private cityField As String

    Private stateField As String

    ''' <summary>
    ''' A string rather than a number, so a leading zero in a postal code is preserved; the same
    ''' holds for the zipcode fields in the address classes.
    ''' </summary>
    Private zipcodeField As String

    Private commentsField As String

    Public Property contactname() As String
        Get
            Return Me.contactnameField
        End Get
        Set(ByVal value As String)
            Me.contactnameField = value
        End Set
    End Property

    Public Property relationship() As String
        Get
            Return Me.relationshipField
        End Get
        Set(ByVal value As String)
            Me.relationshipField = value
        End Set
    End Property

    Public Property relationstartdate() As String
        Get
            Return Me.relationstartdateField
        End Get
        Set(ByVal value As String)
            Me.relationstartdateField = value
        End Set
    End Property

    Public Property homephone() As String
        Get
            Return Me.homephoneField
        End Get
        Set(ByVal value As String)
            Me.homephoneField = value
        End Set
    End Property

    Public Property workphone() As String
        Get
            Return Me.workphoneField
        End Get
        Set(ByVal value As String)
            Me.workphoneField = value
        End Set
    End Property

    Public Property street1() As String
        Get
            Return Me.street1Field
        End Get
        Set(ByVal value As String)
            Me.street1Field = value
        End Set
    End Property

    Public Property street2() As String
        Get
            Return Me.street2Field
        End Get
        Set(ByVal value As String)
            Me.street2Field = value
        End Set
    End Property

    Public Property city() As String
        Get
            Return Me.cityField
        End Get
        Set(ByVal value As String)
            Me.cityField = value
        End Set
    End Property

    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set(ByVal value As String)
            Me.stateField = value
        End Set
    End Property

    Public Property zipcode() As String
        Get
            Return Me.zipcodeField
        End Get
        Set(ByVal value As String)
            Me.zipcodeField = value
        End Set
    End Property

    Public Property comments() As String
        Get
            Return Me.commentsField
        End Get
        Set(ByVal value As String)
            Me.commentsField = value
        End Set
    End Property
End Class

''' <summary>
''' Declares the same six members as mailaddress and homeaddress, but as a distinct type, so an
''' instance of one cannot be assigned where another is expected; copying between them must be done
''' field by field.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class clientworkaddress

    ''' <summary>
    ''' As in the other address types, street1 and street2 are independent strings; a value in
    ''' street2 with an empty street1 is accepted as is.
    ''' </summary>
    Private street1Field As String

    Private street2Field As String

    Private cityField As String

    Private stateField As String

    Private zipcodeField As String

    ''' <summary>
    ''' Records when this address was captured, as text; with several addresses in one outResults,
    ''' choosing the latest means parsing these strings, and the array order alone does not
    ''' guarantee it.
    ''' </summary>
    Private datecapturedField As String

    Public Property street1() As String
        Get
            Return Me.street1Field
        End Get
        Set(ByVal value As String)
            Me.street1Field = value
        End Set
    End Property

    Public Property street2() As String
        Get
            Return Me.street2Field
        End Get
        Set(ByVal value As String)
            Me.street2Field = value
        End Set
    End Property

    Public Property city() As String
        Get
            Return Me.cityField
        End Get
        Set(ByVal value As String)
            Me.cityField = value
        End Set
    End Property

    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set(ByVal value As String)
            Me.stateField = value
        End Set
    End Property

    Public Property zipcode() As String
        Get
            Return Me.zipcodeField
        End Get
        Set(ByVal value As String)
            Me.zipcodeField = value
        End Set
    End Property

    Public Property datecaptured() As String
        Get
            Return Me.datecapturedField
        End Get
        Set(ByVal value As String)
            Me.datecapturedField = value
        End Set
    End Property
End Class

''' <summary>
''' The mailing address shape, kept as its own type so it serializes under the mailaddress element
''' and is never confused with the home or work address arrays.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class mailaddress

    Private street1Field As String

    Private street2Field As String

    Private cityField As String

    Private stateField As String

    Private zipcodeField As String

    ''' <summary>
    ''' Has the same meaning and the same string handling as datecaptured in the other address
    ''' types.
    ''' </summary>
    Private datecapturedField As String

    Public Property street1() As String
        Get
            Return Me.street1Field
        End Get
        Set(ByVal value As String)
            Me.street1Field = value
        End Set
    End Property

    Public Property street2() As String
        Get
            Return Me.street2Field
        End Get
        Set(ByVal value As String)
            Me.street2Field = value
        End Set
    End Property

    Public Property city() As String
        Get
            Return Me.cityField
        End Get
        Set(ByVal value As String)
            Me.cityField = value
        End Set
    End Property

    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set(ByVal value As String)
            Me.stateField = value
        End Set
    End Property

    Public Property zipcode() As String
        Get
            Return Me.zipcodeField
        End Get
        Set(ByVal value As String)
            Me.zipcodeField = value
        End Set
    End Property

    Public Property datecaptured() As String
        Get
            Return Me.datecapturedField
        End Get
        Set(ByVal value As String)
            Me.datecapturedField = value
        End Set
    End Property
End Class

''' <summary>
''' The home address shape. outResults holds these as an array, so more than one home address can
''' arrive for a single result.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class homeaddress

    Private street1Field As String

    Private street2Field As String

    Private cityField As String

    Private stateField As String

    Private zipcodeField As String

    Private datecapturedField As String

    Public Property street1() As String
        Get
            Return Me.street1Field
        End Get
        Set(ByVal value As String)
            Me.street1Field = value
        End Set
    End Property

    Public Property street2() As String
        Get
            Return Me.street2Field
        End Get
        Set(ByVal value As String)
            Me.street2Field = value
        End Set
    End Property

    Public Property city() As String
        Get
            Return Me.cityField
        End Get
        Set(ByVal value As String)
            Me.cityField = value
        End Set
    End Property

    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set(ByVal value As String)
            Me.stateField = value
        End Set
    End Property

    Public Property zipcode() As String
        Get
            Return Me.zipcodeField
        End Get
        Set(ByVal value As String)
            Me.zipcodeField = value
        End Set
    End Property

    Public Property datecaptured() As String
        Get
            Return Me.datecapturedField
        End Get
        Set(ByVal value As String)
            Me.datecapturedField = value
        End Set
    End Property
End Class

''' <summary>
''' Identity and demographic fields for one result. Unlike the other groups it appears once per
''' outResults, not as an array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class demographics

    ''' <summary>
    ''' Kept as a string, so leading zeros and any separators are preserved exactly as received.
    ''' </summary>
    Private ssnField As String

    ''' <summary>
    ''' The date of birth stays text, so computing an age needs parsing, and the parse can fail on
    ''' an empty value or an unexpected format.
    ''' </summary>
    Private dobField As String

    Private fNameField As String

    ''' <summary>
    ''' Only a string here; nothing in this file links it to any other record, so any matching by
    ''' this value is done elsewhere.
    ''' </summary>
    Private familyIdField As String

    Private genderField As String

    Private hispanicIndField As String

    Private lNameField As String

    Private mInitialField As String

    Private nSuffixField As String

    Private prefLanguageField As String

    Private raceField As String

    Public Property ssn() As String
        Get
            Return Me.ssnField
        End Get
        Set(ByVal value As String)
            Me.ssnField = value
        End Set
    End Property

    Public Property dob() As String
        Get
            Return Me.dobField
        End Get
        Set(ByVal value As String)
            Me.dobField = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is fNameField, but the element name follows the property, so it is FName
    ''' with a capital F. XML names are case-sensitive, so an element spelled fName would be
    ''' skipped. LName, MInitial and NSuffix follow the same rule.
    ''' </summary>
    Public Property FName() As String
        Get
            Return Me.fNameField
        End Get
        Set(ByVal value As String)
            Me.fNameField = value
        End Set
    End Property

    Public Property familyId() As String
        Get
            Return Me.familyIdField
        End Get
        Set(ByVal value As String)
            Me.familyIdField = value
        End Set
    End Property

    Public Property gender() As String
        Get
            Return Me.genderField
        End Get
        Set(ByVal value As String)
            Me.genderField = value
        End Set
    End Property

    Public Property hispanicInd() As String
        Get
            Return Me.hispanicIndField
        End Get
        Set(ByVal value As String)
            Me.hispanicIndField = value
        End Set
    End Property

    Public Property LName() As String
        Get
            Return Me.lNameField
        End Get
        Set(ByVal value As String)
            Me.lNameField = value
        End Set
    End Property

    Public Property MInitial() As String
        Get
            Return Me.mInitialField
        End Get
        Set(ByVal value As String)
            Me.mInitialField = value
        End Set
    End Property

    Public Property NSuffix() As String
        Get
            Return Me.nSuffixField
        End Get
        Set(ByVal value As String)
            Me.nSuffixField = value
        End Set
    End Property

    Public Property prefLanguage() As String
        Get
            Return Me.prefLanguageField
        End Get
        Set(ByVal value As String)
            Me.prefLanguageField = value
        End Set
    End Property

    Public Property race() As String
        Get
            Return Me.raceField
        End Get
        Set(ByVal value As String)
            Me.raceField = value
        End Set
    End Property
End Class

''' <summary>
''' One status entry made of an id and a message, both strings. outResults holds an array of these,
''' so one result can carry several.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class status

    ''' <summary>
    ''' An id kept as text, so comparing it with a number needs conversion, and the comparison is
    ''' exact text matching unless the caller parses it.
    ''' </summary>
    Private statusIdField As String

    Private statusMessageField As String

    Public Property statusId() As String
        Get
            Return Me.statusIdField
        End Get
        Set(ByVal value As String)
            Me.statusIdField = value
        End Set
    End Property

    Public Property statusMessage() As String
        Get
            Return Me.statusMessageField
        End Get
        Set(ByVal value As String)
            Me.statusMessageField = value
        End Set
    End Property
End Class

''' <summary>
''' One result unit. Every group is an array except demographics; each array element attribute below
''' writes its entries as repeated sibling elements with no wrapper element around them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class outResults

    ''' <summary>
    ''' Backs the status property below; the array is created by the serializer on read or by the
    ''' caller on write, and this class never allocates or copies it.
    ''' </summary>
    Private statusField() As status

    Private demographicsField As demographics

    Private homeaddressField() As homeaddress

    Private mailaddressField() As mailaddress

    Private clientworkaddressField() As clientworkaddress

    Private clientcontactinfoField() As clientcontactinfo

    Private riskfactorinfoField() As riskfactorinfo

    Private medicalobsevphynutritionField() As medicalobsevphynutrition

    Private generalphyassessField() As generalphyassess

    Private statelabtstrsltsField() As statelabtstrslts

    Private inhouselabtstrsltsField() As inhouselabtstrslts

    Private appointmentsxtimesField() As appointmentsxtimes

    ''' <summary>
    ''' XmlElement on an array removes the wrapper, so each entry becomes its own status element
    ''' directly under this object, and reading gathers all such siblings into the array. IsNullable
    ''' True writes a Nothing entry as an element marked xsi:nil instead of dropping it, so code
    ''' reading the array should expect Nothing entries.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("status", IsNullable:=True)> _
    Public Property status() As status()
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As status())
            ' Stores the array reference as given, so this object and the caller share one array,
            ' and a later change to an entry through either is seen by both.
            Me.statusField = value
        End Set
    End Property

    ''' <summary>
    ''' A single object with no element attribute, so the XML element is named demographics after
    ''' the property; when it is Nothing the element is omitted rather than written as nil.
    ''' </summary>
    Public Property demographics() As demographics
        Get
            Return Me.demographicsField
        End Get
        Set(ByVal value As demographics)
            Me.demographicsField = value
        End Set
    End Property

    ''' <summary>
    ''' Repeated homeaddress elements with no wrapper; a Nothing entry in the array is written as a
    ''' nil element and is read back as Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("homeaddress", IsNullable:=True)> _
    Public Property homeaddress() As homeaddress()
        Get
            Return Me.homeaddressField
        End Get
        Set(ByVal value As homeaddress())
            Me.homeaddressField = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same repeated-element and nil rules as homeaddress, under the element name
    ''' mailaddress.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("mailaddress", IsNullable:=True)> _
    Public Property mailaddress() As mailaddress()
        Get
            Return Me.mailaddressField
        End Get
        Set(ByVal value As mailaddress())
            Me.mailaddressField = value
        End Set
    End Property

    ''' <summary>
    ''' The element name is given explicitly, so renaming this property would not change the XML,
    ''' but changing the string in the attribute would.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("clientworkaddress", IsNullable:=True)> _
    Public Property clientworkaddress() As clientworkaddress()
        Get
            Return Me.clientworkaddressField
        End Get
        Set(ByVal value As clientworkaddress())
            Me.clientworkaddressField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds repeated contact entries; since each contact carries its own address fields, no
    ''' address array is linked to it here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("clientcontactinfo", IsNullable:=True)> _
    Public Property clientcontactinfo() As clientcontactinfo()
        Get
            Return Me.clientcontactinfoField
        End Get
        Set(ByVal value As clientcontactinfo())
            Me.clientcontactinfoField = value
        End Set
    End Property

    ''' <summary>
    ''' Several risk records can arrive per result; this class keeps them in the order the
    ''' serializer reads them and sorts nothing, for example by assessmentdate.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("riskfactorinfo", IsNullable:=True)> _
    Public Property riskfactorinfo() As riskfactorinfo()
        Get
            Return Me.riskfactorinfoField
        End Get
        Set(ByVal value As riskfactorinfo())
            Me.riskfactorinfoField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds repeated nutrition entries under the exact element name medicalobsevphynutrition; an
    ''' element spelled any other way would be skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("medicalobsevphynutrition", IsNullable:=True)> _
    Public Property medicalobsevphynutrition() As medicalobsevphynutrition()
        Get
            Return Me.medicalobsevphynutritionField
        End Get
        Set(ByVal value As medicalobsevphynutrition())
            Me.medicalobsevphynutritionField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds repeated assessment entries. Each one has its own dates, so a caller who wants the
    ''' latest must compare the parsed date strings across the array.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("generalphyassess", IsNullable:=True)> _
    Public Property generalphyassess() As generalphyassess()
        Get
            Return Me.generalphyassessField
        End Get
        Set(ByVal value As generalphyassess())
            Me.generalphyassessField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds repeated state lab entries, with the same nil handling for Nothing entries as every
    ''' other array in this class.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("statelabtstrslts", IsNullable:=True)> _
    Public Property statelabtstrslts() As statelabtstrslts()
        Get
            Return Me.statelabtstrsltsField
        End Get
        Set(ByVal value As statelabtstrslts())
            Me.statelabtstrsltsField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds repeated in-house lab entries; each entry groups four results, so one element can fill
    ''' several results at once.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("inhouselabtstrslts", IsNullable:=True)> _
    Public Property inhouselabtstrslts() As inhouselabtstrslts()
        Get
            Return Me.inhouselabtstrsltsField
        End Get
        Set(ByVal value As inhouselabtstrslts())
            Me.inhouselabtstrsltsField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds repeated appointment entries; the array may be Nothing or contain Nothing entries, so
    ''' check both before indexing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("appointmentsxtimes", IsNullable:=True)> _
    Public Property appointmentsxtimes() As appointmentsxtimes()
        Get
            Return Me.appointmentsxtimesField
        End Get
        Set(ByVal value As appointmentsxtimes())
            Me.appointmentsxtimesField = value
        End Set
    End Property
End Class

''' <summary>
''' The body of the response. countycode is a string while inputParms.county is an Integer, so
''' comparing the two needs a conversion; for example, 7 and the text 07 are equal as numbers but
''' differ as strings.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/")> _
Public Class wsResults

    Private countycodeField As String

    ''' <summary>
    ''' A free-text message returned beside the results. This class gives it no meaning, so any
    ''' meaning must be decided by the caller.
    ''' </summary>
    Private messageField As String

    ''' <summary>
    ''' Can hold several outResults, which lets one response carry more than one result unit for a
    ''' single search.
    ''' </summary>
    Private outresultsField() As outResults

    Private searchpatIdField As String

    Public Property countycode() As String
        Get
            Return Me.countycodeField
        End Get
        Set(ByVal value As String)
            Me.countycodeField = value
        End Set
    End Property

    Public Property message() As String
        Get
            Return Me.messageField
        End Get
        Set(ByVal value As String)
            Me.messageField = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute fixes the element name as lowercase outresults, while the type is named
    ''' outResults, and it removes any wrapper element around the entries; dropping the attribute
    ''' would change both.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("outresults", IsNullable:=True)> _
    Public Property outresults() As outResults()
        Get
            Return Me.outresultsField
        End Get
        Set(ByVal value As outResults())
            ' Like every setter in this file it keeps the passed array itself, with no copy and no
            ' null check, so a Nothing value simply makes the outresults elements disappear on
            ' write.
            Me.outresultsField = value
        End Set
    End Property

    ''' <summary>
    ''' The search id echoed in the response, as text; nothing here checks it against the cndsId
    ''' that was sent.
    ''' </summary>
    Public Property searchpatId() As String
        Get
            Return Me.searchpatIdField
        End Get
        Set(ByVal value As String)
            Me.searchpatIdField = value
        End Set
    End Property
End Class

''' <summary>
''' The second root type. Its only child is the return element, which holds the whole wsResults.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://webservice.wic.his.state.com/"), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="http://webservice.wic.his.state.com/", IsNullable:=False)> _
Public Class wicResultResponse

    ''' <summary>
    ''' A single wsResults, not an array; when the return element is missing on read, this stays
    ''' Nothing, so callers must check it before reaching outresults.
    ''' </summary>
    Private returnField As wsResults

    ''' <summary>
    ''' The brackets escape the VB keyword Return; the XML element is still named return, taken from
    ''' the property name without the brackets.
    ''' </summary>
    Public Property [return]() As wsResults
        Get
            Return Me.returnField
        End Get
        Set(ByVal value As wsResults)
            Me.returnField = value
        End Set
    End Property
End Class
End Namespace
