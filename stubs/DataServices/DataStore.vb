' Stand-in for the data-service back end (see InMemoryDataService.vb): the in-memory store that
' answers the I*DataService operations in place of the server and its database. Written from the
' callers in src/.
Imports System.Collections
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions
Imports Tormevo.Model

Namespace DataServices

    ''' <summary>
    ''' Save…/AddOrUpdate…/Update…/Insert… keep the objects passed in, and so do Create… and …Save…
    ''' (CallListSave, FundAllocationSaveClinics) when a ModelBase is among them; Add…/Insert…/Create…
    ''' of plain values only keep a new object of the model class the operation names, with the
    ''' properties the arguments name (AddEDDHistory(PregnancyID, EDD, …)). A ByRef number named ID or
    ''' &lt;Type&gt;ID of a kept object comes back as that object's ID; a ByRef list of IDs as the IDs of
    ''' the child list of a kept object it stands for, whose children are kept too (those
    ''' MarkedForDelete dropped); a ByRef string named …Path as the folder\file path the bytes passed
    ''' are kept under (a file under the temp folder); other ByRef arguments come back as passed. A
    ''' …InEBT push leaves a record already kept as it is. Get…/Generate… find kept objects by ID or
    ''' by the arguments' names (with no arguments, the first kept one; Food lists by a
    ''' typeID argument: the food type of their category), a Tuple as the last one of its type kept (else a
    ''' Tuple of empty values); Delete…/Remove… drop them; any other call gets the empty
    ''' value of its return type (a Tuple of empty values for a Tuple). Shared by every service object,
    ''' so what one contract keeps, another finds.
    ''' Upload… reads as Save… and Retrive… (the contracts' spelling) as Get…; the items of a list
    ''' passed in are kept, and so are those of a list of lists.
    ''' </summary>
    Friend Module DataStore

        Private ReadOnly m_Items As New List(Of Object)
        ''' <summary>Plain values saved by an operation, under its name without the verb (SaveSystemConfiguration -> SystemConfiguration).</summary>
        Private ReadOnly m_Values As New Dictionary(Of String, Object())(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Lock As New Object

        Private ReadOnly m_SaveVerbs As String() = {"SaveOrUpdate", "AddOrUpdate", "InsertOrUpdate", "Save", "Add", "Update", "Insert", "Create", "Upload"}
        Private ReadOnly m_DropVerbs As String() = {"Delete", "Remove"}
        Private ReadOnly m_GetVerbs As String() = {"Get", "Generate", "Retrive"}

        Public Sub KeepAll(items As Object())
            SyncLock m_Lock
                For Each item In Entities(items)
                    Keep(item)
                Next
            End SyncLock
        End Sub

        Public Function Answer(method As MethodInfo, args As Object()) As Object
            Dim parameters = method.GetParameters()
            Dim returnType = method.ReturnType
            Dim verb As String
            Dim name = If(LeadingVerb(method.Name, m_SaveVerbs) Is Nothing, Regex.Replace(method.Name, "^(\w+?)Save([A-Z]\w*)?$", "Save$1$2"), method.Name) ' CallListSave, FundAllocationSaveClinics read as SaveCallList, SaveFundAllocationClinics
            SyncLock m_Lock
                verb = LeadingVerb(name, m_SaveVerbs)
                If verb IsNot Nothing Then Return Save(verb, name.Substring(verb.Length), parameters, args, returnType, verb = "Create" OrElse name <> method.Name)
                verb = LeadingVerb(method.Name, m_DropVerbs)
                If verb IsNot Nothing Then Return Drop(method.Name.Substring(verb.Length), parameters, args, returnType)
                verb = LeadingVerb(method.Name, m_GetVerbs)
                If verb IsNot Nothing Then Return Find(method.Name.Substring(verb.Length), parameters, args, returnType)
            End SyncLock
            Return EmptyValue(returnType)
        End Function

#Region "Save, Get, Delete"

        ''' <summary>
        ''' With onlyModels (Create…, …Save…) nothing is kept unless a ModelBase is passed or made from
        ''' the values. A ByRef number named ID or &lt;Type&gt;ID of a kept object gets its ID, a ByRef
        ''' list of IDs those of the children it stands for (ChildList), a ByRef …Path string the path
        ''' of the bytes passed (KeptFile).
        ''' </summary>
        Private Function Save(verb As String, subject As String, parameters As ParameterInfo(), args As Object(), returnType As Type, onlyModels As Boolean) As Object
            Dim kept = Entities(args).ToList()
            If onlyModels AndAlso Not kept.OfType(Of ModelBase)().Any() Then kept.Clear()
            ' …InEBT hands a copy to the EBT host: a record the store already holds stays as it is
            If subject.EndsWith("InEBT", StringComparison.OrdinalIgnoreCase) Then kept.RemoveAll(Function(o) m_Items.Any(Function(k) SameEntity(k, o)))
            If kept.Count = 0 Then
                Dim made = MadeFromValues(verb, subject, parameters, args)
                If made IsNot Nothing Then
                    kept.Add(made)
                ElseIf onlyModels Then
                    Return EmptyValue(returnType)
                Else
                    m_Values(subject) = args
                    Return If(returnType Is GetType(Boolean), True, EmptyValue(returnType))
                End If
            End If
            For Each item In kept
                Keep(item)
            Next
            Dim idListType = GetType(List(Of Integer)).MakeByRefType()
            Dim idLists = parameters.Count(Function(p) p.ParameterType Is idListType)
            For i = 0 To parameters.Length - 1
                Dim parameterType = parameters(i).ParameterType
                Dim name = ParameterName(parameters(i))
                Dim children = If(parameterType Is idListType, ChildList(kept, name, idLists = 1), Nothing)
                If children IsNot Nothing Then
                    ' the IDs of the children kept, in list order; a child MarkedForDelete is dropped instead
                    Dim dropped = children.Where(Function(c) True.Equals(FindProperty(c.GetType(), "MarkedForDelete")?.GetValue(c, Nothing))).ToList()
                    m_Items.RemoveAll(Function(o) dropped.Any(Function(c) SameEntity(o, c)))
                    children = children.Except(dropped).ToList()
                    For Each child In children.OrderBy(Function(c) c.ID = 0) ' known ones first, so a new one never takes a passed ID
                        Keep(child)
                    Next
                    args(i) = children.Select(Function(c) c.ID).ToList()
                ElseIf parameterType Is GetType(String).MakeByRefType() AndAlso name.EndsWith("Path", StringComparison.OrdinalIgnoreCase) Then
                    args(i) = If(KeptFile(kept(0), args), args(i))
                End If
                If Not parameterType.IsByRef OrElse Not IsNumberType(parameterType.GetElementType()) Then Continue For
                Dim owner = kept.OfType(Of ModelBase)().FirstOrDefault(Function(o) name.Equals("ID", StringComparison.OrdinalIgnoreCase) OrElse name.Equals(o.GetType().Name & "ID", StringComparison.OrdinalIgnoreCase))
                If owner IsNot Nothing Then args(i) = ChangeType(owner.ID, parameterType.GetElementType())
            Next

            Dim first = kept(0)
            Dim elementType = ElementTypeOf(returnType)
            If returnType IsNot GetType(Object) AndAlso returnType.IsInstanceOfType(first) Then Return first
            If elementType IsNot Nothing Then Return MakeList(returnType, elementType, kept.Where(Function(o) elementType.IsInstanceOfType(o)))
            If returnType Is GetType(Boolean) Then Return True
            If IsNumberType(returnType) AndAlso TypeOf first Is ModelBase Then Return ChangeType(DirectCast(first, ModelBase).ID, returnType)
            If returnType Is GetType(Object) Then Return first
            Return EmptyValue(returnType)
        End Function

        ''' <summary>
        ''' Add…/Insert…/Create… of plain values makes a new object of the model class the subject names,
        ''' setting the properties the arguments name (never the ID); Nothing when no argument names one.
        ''' </summary>
        Private Function MadeFromValues(verb As String, subject As String, parameters As ParameterInfo(), args As Object()) As Object
            Dim type = If(verb = "Add" OrElse verb = "Insert" OrElse verb = "Create", ModelType(subject), Nothing)
            If type Is Nothing OrElse type.GetConstructor(System.Type.EmptyTypes) Is Nothing Then Return Nothing
            Dim made = Activator.CreateInstance(type)
            Dim named As Integer = 0
            For i = 0 To parameters.Length - 1
                Dim prop = FindProperty(type, ParameterName(parameters(i)))
                If prop Is Nothing OrElse Not prop.CanWrite OrElse prop.Name = "ID" OrElse Not prop.PropertyType.IsInstanceOfType(args(i)) Then Continue For
                prop.SetValue(made, args(i), Nothing)
                named += 1
            Next
            Return If(named > 0, made, Nothing)
        End Function

        ''' <summary>
        ''' The child list that a ByRef list of IDs stands for: a list of ModelBase items that a kept
        ''' object sends along (DataMember) and the parameter names, by its name (ScannedDocumentIDs,
        ''' fundAllocationDetailClinicsIDs) or initials (GAD_IDs: GrantAwardDocuments), or, for the
        ''' only such parameter, the object's only such list (IDs). Nothing when none fits.
        ''' </summary>
        Private Function ChildList(kept As List(Of Object), name As String, onlyOne As Boolean) As List(Of ModelBase)
            Dim stem = Regex.Replace(name, "_?IDs$", "", RegexOptions.IgnoreCase)
            For Each owner In kept.OfType(Of ModelBase)()
                Dim lists = owner.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) Attribute.IsDefined(p, GetType(System.Runtime.Serialization.DataMemberAttribute)) AndAlso GetType(ModelBase).IsAssignableFrom(If(ElementTypeOf(p.PropertyType), GetType(Object)))).ToList()
                Dim named = lists.Where(Function(p) Singulars(p.Name).Contains(stem, StringComparer.OrdinalIgnoreCase) OrElse Regex.Replace(p.Name, "[^A-Z]", "") = stem).ToList()
                If named.Count = 0 AndAlso onlyOne Then named = lists
                If named.Count = 1 Then Return If(TryCast(named(0).GetValue(owner, Nothing), IEnumerable), New Object() {}).Cast(Of ModelBase)().ToList()
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The bytes passed to a save (Byte() or List(Of Byte)) kept in a file under the temp folder,
        ''' in a folder named by the saved object's type and named by its ID; the path in the form
        ''' folder\file. Nothing when no bytes or no saved object are passed.
        ''' </summary>
        Private Function KeptFile(saved As Object, args As Object()) As String
            Dim bytes = args.OfType(Of IEnumerable(Of Byte))().FirstOrDefault()
            Dim entity = TryCast(saved, ModelBase)
            If bytes Is Nothing OrElse entity Is Nothing Then Return Nothing
            Dim folder = Path.Combine(Path.GetTempPath(), "DataServices", saved.GetType().Name)
            Directory.CreateDirectory(folder)
            System.IO.File.WriteAllBytes(Path.Combine(folder, CStr(entity.ID)), bytes.ToArray())
            Return folder & "\" & entity.ID
        End Function

        Private Function Find(subject As String, parameters As ParameterInfo(), args As Object(), returnType As Type) As Object
            If subject.Equals("ServerTime", StringComparison.OrdinalIgnoreCase) AndAlso returnType Is GetType(Date) Then Return Date.Now
            If returnType Is GetType(Byte()) AndAlso subject.IndexOf("Lookup", StringComparison.OrdinalIgnoreCase) >= 0 Then Return LookupBytes(args)

            Dim elementType = ElementTypeOf(returnType)
            If elementType Is GetType(Food) AndAlso parameters.Length > 0 AndAlso ParameterName(parameters(0)).Equals("typeID", StringComparison.OrdinalIgnoreCase) Then
                ' GetFoodListFor…(typeID, …): a food's type is worked out from its category (FoodCategory.DetermineFoodTypeID)
                Return MakeList(returnType, elementType, m_Items.Where(Function(o) TypeOf o Is Food AndAlso FoodCategory.DetermineFoodTypeID(DirectCast(o, Food).FoodCategoryID) = CInt(args(0))).ToList())
            End If
            If elementType IsNot Nothing Then
                Return MakeList(returnType, elementType, m_Items.Where(Function(o) elementType.IsInstanceOfType(o) AndAlso Matches(o, parameters, args, False)).ToList())
            End If

            If IsTupleType(returnType) Then Return If(m_Items.LastOrDefault(Function(o) returnType.IsInstanceOfType(o)), EmptyValue(returnType))
            If IsObjectType(returnType) Then
                If IsByID(subject, parameters, returnType) Then
                    Return m_Items.FirstOrDefault(Function(o) returnType.IsInstanceOfType(o) AndAlso HasID(o, args(0)))
                End If
                Return m_Items.FirstOrDefault(Function(o) returnType.IsInstanceOfType(o) AndAlso Matches(o, parameters, args, parameters.Length > 0))
            End If

            Dim values As Object() = Nothing
            If m_Values.TryGetValue(subject, values) AndAlso values.Length = 1 AndAlso returnType.IsInstanceOfType(values(0)) Then Return values(0)
            Return EmptyValue(returnType)
        End Function

        Private Function Drop(subject As String, parameters As ParameterInfo(), args As Object(), returnType As Type) As Object
            Dim removed As Integer = 0
            Dim passed = Entities(args).ToList()
            For Each item In passed
                removed += m_Items.RemoveAll(Function(o) o Is item OrElse SameEntity(o, item))
            Next
            If passed.Count = 0 Then
                ' only IDs or values: the kind of object comes from the operation's name
                Dim type = ModelType(subject)
                If type IsNot Nothing Then
                    If IsByID(subject, parameters, type) Then
                        removed += m_Items.RemoveAll(Function(o) type.IsInstanceOfType(o) AndAlso HasID(o, args(0)))
                    Else
                        removed += m_Items.RemoveAll(Function(o) type.IsInstanceOfType(o) AndAlso Matches(o, parameters, args, True))
                    End If
                End If
                If m_Values.Remove(subject) Then removed += 1
            End If
            If returnType Is GetType(Boolean) Then Return removed > 0
            If IsNumberType(returnType) Then Return ChangeType(removed, returnType)
            Return EmptyValue(returnType)
        End Function

        ''' <summary>
        ''' The lookups behind Configuration.Current travel as a BinaryFormatter image of a list:
        ''' by lookup name a List(Of T): of a Configuration property or a model type so named, else of
        ''' the Configuration property whose getter asks (FoodDistributionRuleMaximumQuantityPerFIs asks for
        ''' "FoodDistributionRuleToctMaximumQuantityPerFIs"); by a type's assembly-qualified name a List(Of Object).
        ''' </summary>
        Private Function LookupBytes(args As Object()) As Byte()
            Dim names = args.OfType(Of String)().ToList()
            If names.Count = 0 Then Return Nothing
            Dim list As Object = Nothing
            For Each name In names
                Dim namedType = Type.GetType(name, False)
                If namedType IsNot Nothing Then
                    list = New List(Of Object)(m_Items.Where(Function(o) namedType.IsInstanceOfType(o)))
                    Exit For
                End If
            Next
            If list Is Nothing Then
                Dim elementType As Type = Nothing
                Dim configurationProperty = GetType(Tormevo.Model.Configuration).GetProperty(names(0), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If configurationProperty IsNot Nothing Then elementType = ElementTypeOf(configurationProperty.PropertyType)
                If elementType Is Nothing Then elementType = ModelType(names(0))
                If elementType Is Nothing Then
                    ' the caller on this thread's stack: Configuration's getter that called GetConfigurationLookup
                    Dim getter = New StackTrace().GetFrames().Select(Function(f) f.GetMethod()).OfType(Of MethodInfo)().FirstOrDefault(Function(m) m.DeclaringType Is GetType(Tormevo.Model.Configuration) AndAlso m.IsSpecialName AndAlso m.Name.StartsWith("get_", StringComparison.Ordinal))
                    If getter IsNot Nothing Then elementType = ElementTypeOf(getter.ReturnType)
                End If
                If elementType Is Nothing Then Return Nothing
                list = MakeList(GetType(List(Of )).MakeGenericType(elementType), elementType, m_Items.Where(Function(o) elementType.IsInstanceOfType(o)))
            End If
            Using stream As New MemoryStream
                Dim formatter As New BinaryFormatter
                formatter.Serialize(stream, list)
                Return stream.ToArray()
            End Using
        End Function

#End Region

#Region "Keeping and matching"

        ''' <summary>
        ''' A new ModelBase (ID 0) gets the next ID of its kind; a known one replaces the kept copy
        ''' with the same ID.
        ''' </summary>
        Private Sub Keep(item As Object)
            Dim entity = TryCast(item, ModelBase)
            If entity IsNot Nothing Then
                If entity.ID = 0 Then
                    entity.ID = NextID(IDKind(item.GetType()))
                Else
                    m_Items.RemoveAll(Function(o) o IsNot item AndAlso SameEntity(o, entity))
                End If
            End If
            If Not m_Items.Any(Function(o) o Is item) Then m_Items.Add(item)
        End Sub

        ''' <summary>The objects among the arguments, the items of a list argument (and of its lists) included.</summary>
        Private Function Entities(args As IEnumerable) As IEnumerable(Of Object)
            Dim found As New List(Of Object)
            For Each arg In args
                If IsObjectValue(arg) Then
                    found.Add(arg)
                ElseIf TypeOf arg Is IEnumerable AndAlso Not TypeOf arg Is String Then
                    found.AddRange(Entities(DirectCast(arg, IEnumerable)))
                End If
            Next
            Return found
        End Function

        Private Function IsObjectValue(value As Object) As Boolean
            Return value IsNot Nothing AndAlso IsObjectType(value.GetType()) AndAlso Not TypeOf value Is IEnumerable
        End Function

        Private Function IsObjectType(type As Type) As Boolean
            Return Not type.IsValueType AndAlso type IsNot GetType(String) AndAlso type IsNot GetType(Object) AndAlso Not GetType(Type).IsAssignableFrom(type) AndAlso ElementTypeOf(type) Is Nothing
        End Function

        ''' <summary>
        ''' IDs are counted per kind: the topmost base class below ModelBase that is not a mere
        ''' base (…Base), so a Child and a Woman, both Individuals, never share an ID, while each
        ''' lookup counts on its own.
        ''' </summary>
        Private Function IDKind(type As Type) As Type
            Dim kind = type
            Dim current = type.BaseType
            While current IsNot Nothing AndAlso current IsNot GetType(ModelBase)
                If Not current.Name.EndsWith("Base", StringComparison.Ordinal) Then kind = current
                current = current.BaseType
            End While
            Return kind
        End Function

        Private Function NextID(kind As Type) As Integer
            Dim last As Integer = 0
            For Each o In m_Items
                If kind.IsInstanceOfType(o) AndAlso DirectCast(o, ModelBase).ID > last Then last = DirectCast(o, ModelBase).ID
            Next
            Return last + 1
        End Function

        Private Function SameEntity(kept As Object, item As Object) As Boolean
            If Not TypeOf kept Is ModelBase OrElse Not TypeOf item Is ModelBase Then Return False
            Return IDKind(kept.GetType()) Is IDKind(item.GetType()) AndAlso DirectCast(kept, ModelBase).ID = DirectCast(item, ModelBase).ID
        End Function

        Private Function HasID(o As Object, id As Object) As Boolean
            Return TypeOf o Is ModelBase AndAlso id IsNot Nothing AndAlso SameValue(DirectCast(o, ModelBase).ID, id)
        End Function

        ''' <summary>
        ''' Get…ByID, or one argument named ID or &lt;Type&gt;ID (a plural type's singular too: reportID
        ''' for Reports), asks for an object by its ID.
        ''' </summary>
        Private Function IsByID(subject As String, parameters As ParameterInfo(), type As Type) As Boolean
            If parameters.Length = 0 OrElse Not IsNumberType(parameters(0).ParameterType) Then Return False
            If subject.EndsWith("ByID", StringComparison.OrdinalIgnoreCase) Then Return True
            Return parameters.Length = 1 AndAlso NamesOwnID(ParameterName(parameters(0)), type)
        End Function

        ''' <summary>ID, or &lt;Type&gt;ID (a plural type's singular too), names the object's own ID.</summary>
        Private Function NamesOwnID(name As String, type As Type) As Boolean
            Return name.Equals("ID", StringComparison.OrdinalIgnoreCase) OrElse Singulars(type.Name).Any(Function(n) name.Equals(n & "ID", StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Each argument that names a property of the object (case aside; a list argument such as
        ''' ClinicIDs names ClinicID and matches any of its items) must equal it; arguments that are
        ''' Nothing or name no property leave the match open; a nonzero &lt;Type&gt;ID names the object's
        ''' own ID. With requireOne, at least one must name a property.
        ''' </summary>
        Private Function Matches(o As Object, parameters As ParameterInfo(), args As Object(), requireOne As Boolean) As Boolean
            Dim matched As Integer = 0
            For i = 0 To parameters.Length - 1
                Dim value = args(i)
                If value Is Nothing OrElse parameters(i).ParameterType.IsByRef Then Continue For
                Dim name = ParameterName(parameters(i))
                Dim isMany = TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String
                Dim prop As PropertyInfo = Nothing
                If isMany Then
                    For Each singular In {Regex.Replace(name, "(List|Collection)$", ""), Regex.Replace(name, "s?(List|Collection)?$", "")}
                        prop = FindProperty(o.GetType(), singular)
                        If prop IsNot Nothing Then Exit For
                    Next
                Else
                    prop = FindProperty(o.GetType(), name)
                    ' StateAgencyID of a StateAgency, which has no such property, is its own ID; 0 asks for all
                    If prop Is Nothing AndAlso Not SameValue(value, 0) AndAlso NamesOwnID(name, o.GetType()) Then prop = FindProperty(o.GetType(), "ID")
                End If
                If prop Is Nothing Then Continue For
                Dim actual = prop.GetValue(o, Nothing)
                If isMany Then
                    If Not DirectCast(value, IEnumerable).Cast(Of Object)().Any(Function(v) SameValue(actual, v)) Then Return False
                ElseIf Not SameValue(actual, value) Then
                    Return False
                End If
                matched += 1
            Next
            Return matched > 0 OrElse Not requireOne
        End Function

        Private Function ParameterName(parameter As ParameterInfo) As String
            Return Regex.Replace(parameter.Name, "^(_|p(?=[A-Z]))", "")
        End Function

        Private Function FindProperty(type As Type, name As String) As PropertyInfo
            Return type.GetProperties(BindingFlags.Public Or BindingFlags.Instance).FirstOrDefault(Function(p) p.CanRead AndAlso p.GetIndexParameters().Length = 0 AndAlso p.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function SameValue(actual As Object, wanted As Object) As Boolean
            If actual Is Nothing OrElse wanted Is Nothing Then Return actual Is wanted
            If TypeOf actual Is String AndAlso TypeOf wanted Is String Then Return String.Equals(actual, wanted, StringComparison.OrdinalIgnoreCase)
            If IsNumberType(actual.GetType()) AndAlso IsNumberType(wanted.GetType()) Then Return Convert.ToDecimal(actual) = Convert.ToDecimal(wanted)
            Return actual.Equals(wanted)
        End Function

#End Region

#Region "Types and values"

        Private Function LeadingVerb(name As String, verbs As String()) As String
            For Each verb In verbs
                If name.StartsWith(verb, StringComparison.OrdinalIgnoreCase) AndAlso (name.Length = verb.Length OrElse Not Char.IsLower(name(verb.Length))) Then Return verb
            Next
            Return Nothing
        End Function

        Private m_ModelTypes As Type()

        ''' <summary>The model class an operation's subject names: CaseInvestigators, AlgorithmByID …</summary>
        Private Function ModelType(subject As String) As Type
            If m_ModelTypes Is Nothing Then
                Dim types As Type()
                Try
                    types = GetType(ModelBase).Assembly.GetTypes()
                Catch ex As ReflectionTypeLoadException
                    types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
                End Try
                m_ModelTypes = types.Where(Function(t) t.IsClass AndAlso Not t.IsAbstract).ToArray()
            End If
            For Each candidate In Singulars(Regex.Replace(subject, "By[A-Z].*$", ""))
                Dim found = m_ModelTypes.FirstOrDefault(Function(t) t.Name.Equals(candidate, StringComparison.OrdinalIgnoreCase))
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ''' <summary>A name and the singulars it may be the plural of: Reports, Report …</summary>
        Private Function Singulars(name As String) As String()
            Return {name, Regex.Replace(name, "s$", ""), Regex.Replace(name, "es$", ""), Regex.Replace(name, "ies$", "y")}
        End Function

        ''' <summary>The element type of a list, array or other collection; Nothing for a String or a single value.</summary>
        Private Function ElementTypeOf(type As Type) As Type
            If type Is GetType(String) Then Return Nothing
            If type.IsArray Then Return type.GetElementType()
            If type.IsGenericType AndAlso type.GetGenericTypeDefinition() Is GetType(IEnumerable(Of )) Then Return type.GetGenericArguments()(0)
            Dim enumerable = type.GetInterfaces().FirstOrDefault(Function(i) i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is GetType(IEnumerable(Of )))
            If enumerable IsNot Nothing Then Return enumerable.GetGenericArguments()(0)
            If GetType(IEnumerable).IsAssignableFrom(type) Then Return GetType(Object)
            Return Nothing
        End Function

        ''' <summary>A collection of the type the operation returns, holding the items.</summary>
        Private Function MakeList(listType As Type, elementType As Type, items As IEnumerable(Of Object)) As Object
            Dim all = items.ToList()
            If listType.IsArray Then
                Dim array = System.Array.CreateInstance(elementType, all.Count)
                For i = 0 To all.Count - 1
                    array.SetValue(all(i), i)
                Next
                Return array
            End If
            Dim list As Object
            If listType.IsInterface OrElse listType.IsAbstract Then
                Dim genericList = GetType(List(Of )).MakeGenericType(elementType)
                If listType.IsAssignableFrom(genericList) Then
                    list = Activator.CreateInstance(genericList)
                ElseIf listType.IsAssignableFrom(GetType(ArrayList)) Then
                    list = New ArrayList
                Else
                    Return Nothing
                End If
            Else
                list = Activator.CreateInstance(listType)
            End If
            Dim add = list.GetType().GetMethod("Add", {elementType})
            For Each item In all
                If add IsNot Nothing Then add.Invoke(list, {item}) Else DirectCast(list, IList).Add(item)
            Next
            Return list
        End Function

        Private Function EmptyValue(type As Type) As Object
            If type Is GetType(Void) Then Return Nothing
            If type.IsValueType Then Return Activator.CreateInstance(type)
            If IsTupleType(type) Then Return Activator.CreateInstance(type, type.GetGenericArguments().Select(AddressOf EmptyValue).ToArray())
            Dim elementType = ElementTypeOf(type)
            If elementType IsNot Nothing Then Return MakeList(type, elementType, Enumerable.Empty(Of Object)())
            Return Nothing
        End Function

        Private Function IsTupleType(type As Type) As Boolean
            Return type.IsGenericType AndAlso type.FullName.StartsWith("System.Tuple`", StringComparison.Ordinal)
        End Function

        Private Function IsNumberType(valueType As Type) As Boolean
            valueType = If(Nullable.GetUnderlyingType(valueType), valueType)
            If valueType.IsEnum Then Return True
            Select Case System.Type.GetTypeCode(valueType)
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Decimal, TypeCode.Single, TypeCode.Double
                    Return True
            End Select
            Return False
        End Function

        Private Function ChangeType(value As Object, type As Type) As Object
            Dim target = If(Nullable.GetUnderlyingType(type), type)
            If target.IsEnum Then Return [Enum].ToObject(target, value)
            Return Convert.ChangeType(value, target)
        End Function

#End Region

    End Module

End Namespace
