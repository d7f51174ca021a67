' Extension methods that give the ContextBase context an ObjectContext-style API: add, attach,
' delete and detach entities, mark chosen columns as modified, and run raw SQL or stored
' procedures. Every entity-state method ends in SetEntityState, which finds the owning context
' through reflection and then works either on an existing ObjectStateEntry or through Entry. The
' query helpers go through ExecuteScalar, ExecuteStoredProcedure and ExecuteNonQuery, which add a
' named-argument list to a procedure name unless the text is marked raw. Identity numbers,
' consignment numbers and scanned-document saves are built on those helpers.
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Core
Imports System.Data.Entity.Infrastructure
Imports System.Runtime.CompilerServices
Imports System.Collections.Generic
Imports System.Reflection
Imports Tormevo.Framework

Public Module EF6Extensions

	''' <summary>
	''' Sets the state of an entity. When a column list is given, only those columns (plus key
	''' columns) are left marked as modified.
	''' </summary>
	<Extension()>
	Private Sub SetEntityState(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T, ByVal State As EntityState, Optional ByVal propertyNames As List(Of String) = Nothing)
		' Reads EF6's private _internalSet field, then _internalContext on that object's base
		' type, then its Owner property, to reach the ContextBase that owns this set; this depends
		' on those internal member names.
		Dim ochild = objectSet.GetType().GetField("_internalSet", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(objectSet)
		Dim octx = ochild.GetType().BaseType.GetField("_internalContext", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ochild)
		Dim ctx As ContextBase = CType(octx.GetType().GetProperty("Owner", BindingFlags.Instance Or BindingFlags.Public).GetValue(octx, Nothing), ContextBase)
		Dim stateEntry As ObjectStateEntry = Nothing
		' An entity that is already tracked is changed through its ObjectStateEntry rather than
		' through Entry.
		If ctx.ObjectStateManager.TryGetObjectStateEntry(entity, stateEntry) Then
			If State = EntityState.Modified Then
				' Pushes the entity's current values into the entry before the state change, so
				' the later Modified state reflects them.
				stateEntry.ApplyCurrentValues(entity)
			End If
			stateEntry.ChangeState(State)
		Else
			Try
				' An untracked entity is attached, and its state is set through the DbContext
				' entry.
				ctx.Entry(entity).State = State
			Catch ex As InvalidOperationException
				'see more at: http://stackoverflow.com/questions/34025883/i-get-following-error-the-property-key-is-part-of-the-object-s-key-information
				If State = EntityState.Modified Then
					' If attaching as Modified throws InvalidOperationException, the entity is
					' inserted instead. Any other state rethrows.
					ctx.Entry(entity).State = EntityState.Added
				Else
					Throw
				End If
			End Try
			' The entry is only fetched when a column list was given, so without a list stateEntry
			' stays Nothing and the filtering below is skipped.
			If propertyNames IsNot Nothing Then
				stateEntry = ctx.ObjectStateManager.GetObjectStateEntry(entity)
			End If
		End If
		' Filtering is skipped for Added entries, because an insert writes every column anyway.
		If stateEntry IsNot Nothing AndAlso propertyNames IsNot Nothing AndAlso stateEntry.State <> EntityState.Added Then
			' Example: key ID, propertyNames {"Title","Status"}, detected changes
			' {"Title","Comment"}. Comment is rejected, Title stays modified, and Status is forced
			' modified below.
			Dim keyNames = stateEntry.EntityKey.EntityKeyValues.Select(Function(k) k.Key).ToList()
			Dim modPropertyNames = stateEntry.GetModifiedProperties().ToList()
			For Each availPropName In modPropertyNames
				If Not keyNames.Contains(availPropName) AndAlso Not propertyNames.Contains(availPropName) Then
					stateEntry.RejectPropertyChanges(availPropName)
				End If
			Next

			' Listed columns that were not detected as changed are marked modified, so they are
			' written even if their value did not change. Key columns are never marked.
			For Each propName In propertyNames
				If Not keyNames.Contains(propName) AndAlso Not modPropertyNames.Contains(propName) Then
					stateEntry.SetModifiedProperty(propName)
				End If
			Next
		End If
	End Sub

	<Extension()>
	Public Sub AddObject(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		SetEntityState(objectSet, entity, EntityState.Added)
	End Sub

	<Extension()>
	Public Sub AttachAsModified(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		SetEntityState(objectSet, entity, EntityState.Modified)
	End Sub
	' /// <summary>
	' /// This is redundant, use AttachAsModified.
	' /// </summary>
	<Extension()>
	Public Sub AddOrUpdate(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		' A Nothing entity is ignored.
		If entity IsNot Nothing Then
			Dim cacheable As ICacheableWithID = TryCast(CObj(entity), ICacheableWithID)
			' Only an ICacheableWithID whose ID is 0 is inserted. Every other entity, including
			' types without that interface, goes through Modified, which can itself fall back to
			' Added.
			If cacheable IsNot Nothing AndAlso cacheable.ID = 0 Then
				SetEntityState(objectSet, entity, EntityState.Added)
			Else
				SetEntityState(objectSet, entity, EntityState.Modified)
			End If
		End If
	End Sub
' /// <summary>
' /// This is redundant, use AttachAsModified.
' /// </summary>
<Extension()>
	Public Sub InsertOrUpdate(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		objectSet.AddOrUpdate(entity)
	End Sub

	<Extension()>
	Public Sub AttachAsColumnsModified(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T, ByVal propertyNames As List(Of String))
		SetEntityState(objectSet, entity, EntityState.Modified, propertyNames)
	End Sub

	<Extension()>
	Public Sub AttachAsColumnModified(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T, ByVal propertyName As String)
		' Wraps the single name in a one-item list.
		Dim columnList As New List(Of String)()
		columnList.Add(propertyName)
		objectSet.AttachAsColumnsModified(entity, columnList)
	End Sub

	<Extension()>
	Public Function CreateEntityKey(Of T As Class)(ByVal context As ContextBase, ByVal entitySetName As String, ByVal entity As T) As EntityKey
		' Passes the call to the underlying ObjectContext, using the given entity set name.
		Return context.ObjectContext.CreateEntityKey(entitySetName, entity)

	End Function

	<Extension()>
	Public Function CreateObject(Of T As Class)(ByVal objectSet As DbSet(Of T)) As T
		' you could also use the Activator class instead
		' to create a instance of T (check if T has a parameterless constructor first)
		Return objectSet.Create()
	End Function

	<Extension()>
	Public Sub AttachAndDelete(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		SetEntityState(objectSet, entity, EntityState.Deleted)
	End Sub

	<Extension()>
	Public Sub DeleteObject(Of T As Class)(ByVal context As ContextBase, entity As T)
		' This overload resolves the DbSet from the context with Set(Of T).
		SetEntityState(context.[Set](Of T)(), entity, EntityState.Deleted)
	End Sub

	<Extension()>
	Public Sub DeleteObject(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		SetEntityState(objectSet, entity, EntityState.Deleted)
	End Sub

	<Extension()>
	Public Sub Detach(Of T As Class)(ByVal objectSet As DbSet(Of T), entity As T)
		' A tracked entity is detached through ChangeState. An untracked one goes through Entry.
		SetEntityState(objectSet, entity, EntityState.Detached)
	End Sub

	<Extension()>
	Public Function GetNextIdentityValue(ByVal context As ContextBase, Optional ByVal pName As String = Nothing, Optional ByVal pClinicID As Integer? = Nothing, Optional ByVal pRange As Integer? = Nothing) As Long
		' All three parameters are always added, even when they are Nothing. The call text becomes
		' "dbo.spGetNextIdentityValue @pName = @pName,@pClinicID = @pClinicID,@pRange = @pRange".
		Using Parameters As New ObjectParameters
			Parameters.Add("pName", pName)
			Parameters.Add("pClinicID", pClinicID)
			Parameters.Add("pRange", pRange)

			Return context.ExecuteScalar(Of Long)("dbo.spGetNextIdentityValue", Parameters)
		End Using
	End Function

	<Extension()>
	Public Function ExecuteScalar(Of T)(ByVal context As ContextBase, ByVal commandText As String, Optional ByVal Parameters As ObjectParameters = Nothing, Optional ByVal IsRawQuery As Boolean = False) As T
		Dim result As ObjectResult(Of T)
		' With no parameters, the text runs unchanged, with no argument list appended.
		If Parameters Is Nothing OrElse Parameters.Count = 0 Then
			result = context.ObjectContext.ExecuteStoreQuery(Of T)(commandText)
			' Returns the first row's value, or the default of T (0 for Long) when no row comes
			' back.
			Return result.FirstOrDefault()

		Else
			' Appends "@name = @name" pairs unless the caller marked the text as raw SQL.
			commandText = FixStoredProcedureName(commandText, Parameters, IsRawQuery)

			result = context.ObjectContext.ExecuteStoreQuery(Of T)(commandText, Parameters.ToStoreQueryArray())
			Return result.FirstOrDefault()

		End If
	End Function

	<Extension()>
	Public Function ExecuteStoredProcedure(Of T)(ByVal Context As ContextBase, ByVal StoredProcedureName As String, Optional ByVal Parameters As ObjectParameters = Nothing, Optional ByVal IsRawQuery As Boolean = False) As List(Of T)
		Dim result As ObjectResult(Of T)
		' Same branching as ExecuteScalar, but every row is materialized into a list.
		If Parameters Is Nothing OrElse Parameters.Count = 0 Then
			result = Context.ObjectContext.ExecuteStoreQuery(Of T)(StoredProcedureName)
			Return result.ToList()
		Else
			StoredProcedureName = FixStoredProcedureName(StoredProcedureName, Parameters, IsRawQuery)

			result = Context.ObjectContext.ExecuteStoreQuery(Of T)(StoredProcedureName, Parameters.ToStoreQueryArray())
			Return result.ToList()
		End If
	End Function

	<Extension()>
	Public Function ExecuteNonQuery(ByVal Context As ContextBase, ByVal StoredProcedureName As String, Optional ByVal Parameters As ObjectParameters = Nothing, Optional ByVal IsRawQuery As Boolean = False) As Integer
		' Returns the affected-row count that ExecuteStoreCommand reports.
		If Parameters Is Nothing OrElse Parameters.Count = 0 Then
			Return Context.ObjectContext.ExecuteStoreCommand(StoredProcedureName)
		Else
			StoredProcedureName = FixStoredProcedureName(StoredProcedureName, Parameters, IsRawQuery)

			Return Context.ObjectContext.ExecuteStoreCommand(StoredProcedureName, Parameters.ToStoreQueryArray())
		End If
	End Function
	''' <summary>
	''' Turns a procedure name into a call with named arguments, in parameter order. It is only
	''' reached when at least one parameter exists, and raw queries pass through untouched.
	''' </summary>
	Private Function FixStoredProcedureName(ByVal StoredProcedureName As String, ByVal Parameters As ObjectParameters, ByVal IsRawQuery As Boolean) As String
		If Not IsRawQuery Then
			' Makes sure one space separates the procedure name from its first argument.
			If Not StoredProcedureName.EndsWith(" ") Then
				StoredProcedureName &= " "
			End If

			For pleCount As Integer = 0 To Parameters.Count - 1
				' Arguments after the first are separated by a comma with no space.
				If pleCount > 0 Then
					StoredProcedureName &= ","
				End If

				' A name without "@" gets it added on both sides. A name that already starts with
				' "@" is used as written, for example "@x = @x".
				If Not Parameters(pleCount).Name.StartsWith("@") Then
					StoredProcedureName &= "@" & Parameters(pleCount).Name & " = @" & Parameters(pleCount).Name
				Else
					StoredProcedureName &= Parameters(pleCount).Name & " = " & Parameters(pleCount).Name
				End If
			Next
		End If

		Return StoredProcedureName
	End Function

	<Extension()>
	Public Function ExecuteSQLQuery(Of T)(ByVal Context As ContextBase, ByVal SQLQuery As String, Optional ByVal Parameters As ObjectParameters = Nothing) As List(Of T)
		' Passing True keeps FixStoredProcedureName from appending arguments, so parameterized SQL
		' text runs as written.
		Return Context.ExecuteStoredProcedure(Of T)(SQLQuery, Parameters, True)
	End Function

	<Extension()>
	Public Function GetNextConsignmentValue(ByVal context As ContextBase, Optional ByVal TableName As String = Nothing, Optional ByVal ServerID As Integer? = Nothing, Optional ByVal Range As Long? = Nothing, Optional ByVal ModifyUserID As Integer? = Nothing) As Long
		Dim ret As Long = 0
		Using Parameters As New ObjectParameters
			Parameters.Add("TableName", TableName)
			Parameters.Add("ServerID", ServerID)
			Parameters.Add("Range", Range)
			Parameters.Add("ModifyUserID", ModifyUserID)

			ret = context.ExecuteScalar(Of Long)("dbo.spGetNextConsignmentValue", Parameters)
		End Using

		'If we get a 0 back for value, and ServerID is 1 - reserve more
		If ret = 0 AndAlso ServerID.GetValueOrDefault(0) = 1 Then
			' After reserving a new block, the procedure is called once more with the same
			' arguments.
			context.ReserveConsignmentBlock(TableName, ServerID, Range, ModifyUserID)

			Using Parameters As New ObjectParameters
				Parameters.Add("TableName", TableName)
				Parameters.Add("ServerID", ServerID)
				Parameters.Add("Range", Range)
				Parameters.Add("ModifyUserID", ModifyUserID)

				' This second result is returned even if it is still 0. There is no further retry.
				ret = context.ExecuteScalar(Of Long)("dbo.spGetNextConsignmentValue", Parameters)
			End Using
		End If

		Return ret
	End Function

	<Extension()>
	Public Sub ReserveConsignmentBlock(ByVal context As ContextBase, Optional ByVal TableName As String = Nothing, Optional ByVal ServerID As Integer? = Nothing, Optional ByVal Range As Long? = Nothing, Optional ByVal ModifyUserID As Integer? = Nothing)
		Using Parameters As New ObjectParameters
			Parameters.Add("TableName", TableName)
			Parameters.Add("ServerID", ServerID)
			Parameters.Add("Range", Range)
			Parameters.Add("ModifyUserID", ModifyUserID)

			' The reservation returns nothing that is used here; only its side effect on the
			' database matters.
			context.ExecuteNonQuery("dbo.spReserveNextConsignmentBlock", Parameters)
		End Using
	End Sub

	<Extension()>
	Public Function InsertOrUpdateScannedDocument(ByVal dbo As ContextBase, ByVal document As ScannedDocument) As Integer
		Dim existingID As Integer = 0
		' StaffEducationToScannedDocument keeps the scanned document's key in ScannedDocumentID
		' instead of ID.
		If TypeOf CObj(document) Is StaffEducationToScannedDocument Then
			existingID = CType(CObj(document), StaffEducationToScannedDocument).ScannedDocumentID
		Else
			existingID = document.ID
		End If

		' Uses the same test as the SQL's COALESCE(@ID, 0) <= 0, so this flag matches the branch
		' the SQL takes.
		Dim isNewRecord As Boolean = (existingID <= 0)

		' The new or existing row ID comes back from the SQL. This method does not write it to the
		' document's ID, so callers must use the return value.
		existingID = dbo.InsertOrUpdateScannedDocument(existingID,
													   document.DocumentKey,
													   document.Title,
													   document.DateTimeScanned,
													   document.ScannedBy,
													   document.Comment,
													   document.ServerFilePath)

		'Maintain the LastModified and CreatedBy fields on the object so that Activity Feed Logging logic will work correctly
		document.LastModifiedByAppUserID = dbo.DataService.LoggedInUserID
		' This is a separate clock read from the one sent to the database, so the two timestamps
		' can differ slightly.
		document.LastModifiedDate = TormevoDateTime.Now
		' Creation audit fields are only set on the object when a row was inserted.
		If (isNewRecord) Then
			document.CreatedByAppUserID = document.LastModifiedByAppUserID
			document.CreatedDate = document.LastModifiedDate
		End If

		Return existingID
	End Function

	<Extension()>
	Private Function InsertOrUpdateScannedDocument(ByVal dbo As ContextBase,
										   ByVal ID As Integer,
										   ByVal DocumentKey As Integer?,
										   ByVal Title As String,
										   ByVal DateTimeScanned As DateTime,
										   ByVal ScannedBy As String,
										   ByVal Comment As String,
										   ByVal ServerFilePath As String) As Integer
		Dim pID As Integer = ID
		Dim pDocumentKey As Integer? = DocumentKey
		' In VB, String.Empty + Nothing gives "", so the string columns receive empty strings
		' rather than NULL. DocumentKey may still be sent as NULL.
		Dim pTitle As String = String.Empty + Title
		Dim pDateTimeScanned As DateTime = DateTimeScanned
		Dim pScannedBy As String = String.Empty + ScannedBy
		Dim pComment As String = String.Empty + Comment
		Dim pServerFilePath As String = String.Empty + ServerFilePath
		Dim ModifyUserID As Integer = dbo.DataService.LoggedInUserID
		Dim ModifyDate As DateTime = TormevoDateTime.Now

		' XCData is used only to hold the multi-line SQL text; .Value returns it. The SQL inserts
		' and reads SCOPE_IDENTITY when the ID is missing or not positive, otherwise it updates
		' the row without touching the Created fields. Either way it ends with a one-row SELECT of
		' the ID.
		Dim sql As String = New XCData("
			DECLARE @ID INT = @pID
			DECLARE @DocumentKey INT = @pDocumentKey
			DECLARE @Title VARCHAR(255) = @pTitle
			DECLARE @DateTimeScanned DATETIME = @pDateTimeScanned
			DECLARE @ScannedBy VARCHAR(50) = @pScannedBy
			DECLARE @Comment VARCHAR(MAX) = @pComment
			DECLARE @ServerFilePath VARCHAR(255) = @pServerFilePath
			DECLARE @ModifyUserID INT = @pModifyUserID
			DECLARE @ModifyDate DATETIME = @pModifyDate

			IF COALESCE(@ID, 0) <= 0
			BEGIN
				INSERT dbo.ScannedDocument
					   (DocumentKey, Title, DateTimeScanned, ScannedBy, Comment, ServerFilePath, CreatedByAppUserID, CreatedDate, LastModifiedByAppUserID, LastModifiedDate)
				VALUES
					   (@DocumentKey, @Title, @DateTimeScanned, @ScannedBy, @Comment, @ServerFilePath, @ModifyUserID, @ModifyDate, @ModifyUserID, @ModifyDate) 

				SELECT	@ID = SCOPE_IDENTITY()
			END
			ELSE
			BEGIN
				UPDATE	dbo.ScannedDocument
				SET		DocumentKey = @DocumentKey, 
						Title = @Title, 
						DateTimeScanned = @DateTimeScanned,
						ScannedBy = @ScannedBy,
						Comment = @Comment,
						ServerFilePath = @ServerFilePath,
						LastModifiedByAppUserID = @ModifyUserID,
						LastModifiedDate = @ModifyDate
				WHERE	ID = @ID
			END

			SELECT	ID = @ID	
			").Value

		' The "p" prefixes match the @p variables declared in the SQL. Raw mode stops an argument
		' list from being appended.
		Using Parameters As New ObjectParameters
			Parameters.Add("pID", pID)
			Parameters.Add("pDocumentKey", pDocumentKey)
			Parameters.Add("pTitle", pTitle)
			Parameters.Add("pDateTimeScanned", pDateTimeScanned)
			Parameters.Add("pScannedBy", pScannedBy)
			Parameters.Add("pComment", pComment)
			Parameters.Add("pServerFilePath", pServerFilePath)
			Parameters.Add("pModifyUserID", ModifyUserID)
			Parameters.Add("pModifyDate", ModifyDate)

			' ExecuteScalar returns that final ID row, or 0 if nothing was selected.
			Return dbo.ExecuteScalar(Of Integer)(sql, Parameters, True)
		End Using
	End Function


	<Extension()>
	Public Function ExecuteStoreCommand(ByVal dbo As ContextBase, ByVal commandText As String, ByVal ParamArray parameters As Object()) As Integer
		' The ParamArray values go straight to ObjectContext.ExecuteStoreCommand, with no name
		' rewriting.
		Return dbo.ObjectContext.ExecuteStoreCommand(commandText, parameters)
	End Function

	<Extension()>
	Public Sub AcceptAllChanges(ByVal dbo As ContextBase)
		' Persists pending changes through SaveChanges rather than only accepting them in memory.
		dbo.SaveChanges()
	End Sub

	<Extension()>
	Public Function SaveChanges(ByVal context As ContextBase, ByVal options As SaveOptions) As Integer
		' Ignore options for now
		Return context.SaveChanges()
	End Function

	<Extension()>
	Public Function WithNoTracking(ByVal query As IQueryable) As IQueryable
		' Only EF DbQuery instances can switch to no-tracking. Any other IQueryable is returned
		' unchanged.
		Dim dbQuery = TryCast(query, DbQuery)
		If dbQuery IsNot Nothing Then
			Return dbQuery.AsNoTracking()
		End If
		Return query
	End Function

	<Extension()>
	Public Sub ClearChangeTracking(ByVal dbo As ContextBase)
		If dbo IsNot Nothing Then
			' The entries are copied to a list first, because detaching changes the tracker's
			' collection while it would otherwise be enumerated.
			Dim dbEntries = dbo.ChangeTracker.Entries().ToList()
			dbEntries.ForEach(New Action(Of DbEntityEntry)(Sub(e)
															   e.State = EntityState.Detached
														   End Sub))
		End If
	End Sub

	''' <summary>
	''' A missing value is sent as 0 rather than as a database NULL.
	''' </summary>
	Public Function CreateNullableParameter(ParameterName As String, ParmeterValue As Integer?) As System.Data.Entity.Core.Objects.ObjectParameter
		If ParmeterValue.HasValue Then
			Return New ObjectParameter(ParameterName, ParmeterValue.Value)
		Else
			Return New ObjectParameter(ParameterName, 0)
		End If
	End Function

	''' <summary>
	''' A missing value is sent as the Integer 0, not as Boolean False, so the parameter's type
	''' depends on whether a value was given.
	''' </summary>
	Public Function CreateNullableParameter(ParameterName As String, ParmeterValue As Boolean?) As System.Data.Entity.Core.Objects.ObjectParameter
		If ParmeterValue.HasValue Then
			Return New ObjectParameter(ParameterName, ParmeterValue.Value)
		Else
			Return New ObjectParameter(ParameterName, 0)
		End If
	End Function

	''' <summary>
	''' Nothing and "" both produce an empty-string parameter, never NULL.
	''' </summary>
	Public Function CreateNullableParameter(ParameterName As String, ParmeterValue As String) As System.Data.Entity.Core.Objects.ObjectParameter
		If Not String.IsNullOrEmpty(ParmeterValue) Then
			Return New ObjectParameter(ParameterName, ParmeterValue)
		Else
			Return New ObjectParameter(ParameterName, String.Empty)
		End If
	End Function

End Module
