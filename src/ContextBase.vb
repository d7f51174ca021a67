' Entity Framework context base that stamps audit fields on save and can trace every SQL statement
' to a daily, per-machine log file. The constructor configures the context and, when the
' LogSQLStatements setting is "Y", routes Database.Log into an in-memory buffer kept by each
' instance. The first logged statement of each day in the process purges this machine's older log
' files and fixes the shared file name. Disposal appends a footer with the elapsed time and writes
' the buffer to that file. The shared state, the last purge date and the file name, is guarded by
' one shared lock.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.Core.Objects
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports Tormevo.Utilities.Interfaces
Imports System.Data.Common
Public Class ContextBase : Inherits DbContext

#Region "Properties"
	''' <summary>
	''' Supplies the user ID written into audit fields; callers may replace it before saving.
	''' </summary>
	Property DataService As IDataService = New DataServiceBase

	Private Property SessionId As Guid

#End Region

#Region "Constructors"
	Public Sub New(ByVal connectionString As String)
		MyBase.New(connectionString)
		' With proxy creation off, queries return plain entity objects; validation on save is
		' skipped.
		Configuration.ProxyCreationEnabled = False
		Configuration.ValidateOnSaveEnabled = False
		' The timeout is in seconds, so commands may run for up to one hour.
		ObjectContext.CommandTimeout = 3600
		InitializeLogging()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			' Logging is flushed only on explicit disposal, not from a finalizer.
			FinalizeLogging()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Public Overrides Function SaveChanges() As Integer
		'react to ModelBase objects
		For Each entry As DbEntityEntry In ChangeTracker.Entries().Where(Function(e) e.State = EntityState.Added OrElse e.State = EntityState.Modified).Select(Function(e) e)
			If TypeOf entry.Entity Is ModelBase Then
				Dim m = DirectCast(entry.Entity, ModelBase)
				Dim d = Now
				Dim id = DataService.LoggedInUserID
				m.LastModifiedDate = d
				m.LastModifiedByAppUserID = id
				' Modified entities keep their creation stamp unless it is missing; for example, a
				' modified row with CreatedDate at Date.MinValue or creator 0 gets both filled
				' with the current time and user.
				If entry.State <> EntityState.Added AndAlso m.CreatedDate.Date <> Date.MinValue AndAlso m.CreatedByAppUserID <> 0 Then Continue For
				m.CreatedDate = d
				m.CreatedByAppUserID = id
			End If
		Next
		Return MyBase.SaveChanges()
	End Function

	Public ReadOnly Property ObjectContext As ObjectContext
		Get
			Return CType(Me, IObjectContextAdapter).ObjectContext
		End Get
	End Property
	Public Property CommandTimeout As Integer?
		Get
			Return ObjectContext.CommandTimeout
		End Get
		Set(value As Integer?)
			ObjectContext.CommandTimeout = value
		End Set
	End Property
	Public ReadOnly Property ObjectStateManager As ObjectStateManager
		Get
			Return ObjectContext.ObjectStateManager
		End Get
	End Property

	Public ReadOnly Property Connection As DbConnection
		Get
			Return Database.Connection
		End Get
	End Property

#End Region

#Region "SQL Logging"

	Private Shared m_LastPurgeDate As DateTime?
	Private Shared m_LogFileName As String
	Private Shared m_LogLocker As New Object
	Private Sub InitializeLogging()
		If IsLoggingEnabled() Then
			SessionId = Guid.NewGuid
			Log = New StringBuilder
			StartTicks = DateTime.Now.Ticks
			Database.Log = AddressOf Me.LogSQL
		End If
	End Sub

	Private Sub FinalizeLogging()
		If IsLoggingEnabled() Then
			' EndTicks is not set anywhere else, so the elapsed time runs from construction to
			' disposal.
			If EndTicks = 0 Then EndTicks = DateTime.Now.Ticks
			Try
				SyncLock m_LogLocker
					' Nothing is written when logging produced no text.
					If Not Log Is Nothing AndAlso Log.Length > 0 Then
						AppendLogFooter()
						' Uses the shared file name set by PurgeLogs, which runs at the first
						' logged statement.
						File.AppendAllText(m_LogFileName, Log.ToString)
						Log.Clear()
					End If
				End SyncLock
			Catch ex As Exception
				'swallow an exception if we can't log it
			End Try
		End If
	End Sub
	Private Function GetLogFileDirectory() As String
		Return Path.Combine(ConfigurationManager.AppSettings("UploadedDirectory"), "SQLTrace")
	End Function
	Private Function GetLogFilePath(ByVal AsOfDate As DateTime) As String
		Dim LogFileDirectory = GetLogFileDirectory()
		' Creates the directory if needed; CreateDirectory does nothing when the directory already
		' exists.
		If Not File.Exists(LogFileDirectory) Then Directory.CreateDirectory(LogFileDirectory)
		' For example, a machine named WS1 gets WS1.yyyy_MM_dd.log, filled with the given date,
		' under UploadedDirectory\SQLTrace.
		Return Path.Combine(LogFileDirectory, Environment.MachineName & "." & AsOfDate.ToString("yyyy_MM_dd") & ".log")
	End Function
	Private Sub PurgeLogs()
		SyncLock m_LogLocker
			Dim TodaysLogFileName = GetLogFilePath(DateTime.Today)
			Dim YesterdaysLogFileName = GetLogFilePath(DateTime.Today.AddDays(-1))
			m_LogFileName = TodaysLogFileName
			Log.Append("Starting SQLTrace Log File Purge: ")
			Log.Append(DateTime.Now.ToString("F"))
			Log.AppendLine()
			Dim LogDirectory = GetLogFileDirectory()
			Dim LogFileNames = Directory.GetFiles(GetLogFileDirectory, "*.log")
			Dim PurgedCount = 0
			If Not LogFileNames Is Nothing OrElse LogFileNames.Length > 0 Then
				For Each LogFileName In LogFileNames
					' Only this machine's files are removed, and today's and yesterday's files are
					' kept.
					If LogFileName.Contains(Environment.MachineName & ".") AndAlso _
					LogFileName <> TodaysLogFileName AndAlso LogFileName <> YesterdaysLogFileName Then
						Try
							File.Delete(LogFileName)
							'log what happened here
							PurgedCount += 1
							Log.Append("Purged: ")
							Log.Append(Path.GetFileName(LogFileName))
							Log.AppendLine()
						Catch ex As Exception
							Try
								'probably locked - let it remain and try again tomorrow
								Log.Append("Could Not Purge: ")
								Log.Append(Path.GetFileName(LogFileName))
								Log.AppendLine()
							Catch
							End Try
						End Try
					End If
				Next
			End If
			If PurgedCount < 1 Then
				Log.Append("*** No files needed to be purged ***")
				Log.AppendLine()
			End If
			Log.Append("Ended SQLTrace Log File Purge ")
			Log.Append(DateTime.Now.ToString("F"))
			Log.AppendLine()
		End SyncLock
	End Sub
	Private Sub AppendLogHeader()
		' Written once per buffer, because the header is added only while the buffer is empty.
		If Log.Length < 1 Then
			Log.Append("Open Source: ")
			Log.Append(Me.GetType.Name)
			Log.Append(" ")
			Log.Append(SessionId.ToString("P"))
			Log.AppendLine()
		End If
	End Sub
	Private Sub AppendLogFooter()
		' Ticks are 100 ns, so dividing by 10000 gives milliseconds; 15,000,000 ticks is 1500 ms,
		' which is above 1000, so the line is flagged.
		Dim Elapsedms As Long = (EndTicks - StartTicks) \ 10000
		If Elapsedms > 1000 Then
			Log.Append("-- Total Elapsed Time (WARNING): ")
		Else
			Log.Append("-- Total Elapsed Time: ")
		End If
		Log.Append(Elapsedms.ToString("0"))
		Log.Append(" ms")
		Log.AppendLine()
		Log.Append("Close Source: ")
		Log.Append(Me.GetType.Name)
		Log.Append(" ")
		Log.Append(SessionId.ToString("P"))
		Log.AppendLine()
		Log.AppendLine()
	End Sub

	Private Sub PurgeOldFiles()
		' The first call in the process treats yesterday as the last purge, so a purge runs once
		' per day.
		m_LastPurgeDate = If(m_LastPurgeDate, DateTime.Today.AddDays(-1))
		If m_LastPurgeDate.Value < DateTime.Today Then
			m_LastPurgeDate = DateTime.Today
			PurgeLogs()
		End If
	End Sub

	Private Sub LogSQL(ByVal commandText As String)
		If Not String.IsNullOrWhiteSpace(commandText) Then
			' The header comes before the purge notes so that they sit inside this session's
			' block.
			AppendLogHeader()
			PurgeOldFiles()
			Log.Append(commandText)
			'I have seen an EF scalar command actually end with <cr>?
			If Not commandText.EndsWith(vbCr) AndAlso Not commandText.EndsWith(vbLf) Then
				Log.AppendLine()
			End If
		End If
	End Sub

	Private Log As StringBuilder
	Private StartTicks As Long
	Private EndTicks As Long

#End Region
#Region "SQL Logging - settings"
	Private Function IsLoggingEnabled() As Boolean
		' Only the exact, case-sensitive value Y turns logging on, and the setting is read on
		' every check.
		Return ConfigurationManager.AppSettings("LogSQLStatements").Equals("Y")
	End Function

#End Region

End Class
