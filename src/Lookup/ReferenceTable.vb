' Keeps each node of the embedded metadata resource in a shared field, loaded through
' GetMetaDataItem on first access and reused afterwards. Some node names differ from the property
' names: LockAdditionAndDeletions, LockColumns, Sql and ForeignKeyToDisplayColumnNameMappings.
Namespace Lookup

	''' <summary>
	''' meta data on the other tables.
	''' </summary>
	Partial Public Class ReferenceTable
		Inherits ModelBase

		''' <summary>
		''' Each field stays Nothing until its property first succeeds; if GetMetaDataItem throws
		''' for a missing node, nothing is cached and the next access reads the resource again.
		''' </summary>
		Private Shared m_LockedRecords As XElement
		Private Shared m_LockAdditionAndDeletionList As XElement
		Private Shared m_LockColumnsPerTable As XElement
		Private Shared m_HideColumnsPerTable As XElement
		Private Shared m_ForeignTableMappings As XElement
		Private Shared m_SqlClause As XElement
		Private Shared m_ForeignKeyToColumnMappings As XElement

		Public Shared ReadOnly Property LockedRecords As XElement
			Get
				If (m_LockedRecords Is Nothing) Then
					m_LockedRecords = GetMetaDataItem("LockedRecords")
				End If
				Return (m_LockedRecords)
			End Get
		End Property

		''' <summary>
		''' Read by IsAllowAdd for each table's AllowAdd setting.
		''' </summary>
		Public Shared ReadOnly Property LockAdditionAndDeletionList As XElement
			Get
				If (m_LockAdditionAndDeletionList Is Nothing) Then
					m_LockAdditionAndDeletionList = GetMetaDataItem("LockAdditionAndDeletions")
				End If
				Return (m_LockAdditionAndDeletionList)
			End Get
		End Property

		Public Shared ReadOnly Property LockColumnsPerTable As XElement
			Get
				If (m_LockColumnsPerTable Is Nothing) Then
					m_LockColumnsPerTable = GetMetaDataItem("LockColumns")
				End If
				Return (m_LockColumnsPerTable)
			End Get
		End Property

		Public Shared ReadOnly Property HideColumnsPerTable As XElement
			Get
				If (m_HideColumnsPerTable Is Nothing) Then
					m_HideColumnsPerTable = GetMetaDataItem("HideColumns")
				End If
				Return (m_HideColumnsPerTable)
			End Get
		End Property

		''' <summary>
		''' Mapping elements here override the name that GetAllForeignTableNamesForTable would
		''' derive by stripping ID.
		''' </summary>
		Public Shared ReadOnly Property ForeignTableMappings As XElement
			Get
				If (m_ForeignTableMappings Is Nothing) Then
					m_ForeignTableMappings = GetMetaDataItem("ForeignTableMappings")
				End If
				Return (m_ForeignTableMappings)
			End Get
		End Property

		''' <summary>
		''' Supplies the Table elements whose WhereClause attributes GetReferenceTableData and
		''' GetRecordsForTable pass to the data service.
		''' </summary>
		Public Shared ReadOnly Property SqlClause As XElement
			Get
				If (m_SqlClause Is Nothing) Then
					m_SqlClause = GetMetaDataItem("Sql")
				End If
				Return (m_SqlClause)
			End Get
		End Property

		Public Shared ReadOnly Property ForeignKeyToColumnMappings As XElement
			Get
				If (m_ForeignKeyToColumnMappings Is Nothing) Then
					m_ForeignKeyToColumnMappings = GetMetaDataItem("ForeignKeyToDisplayColumnNameMappings")
				End If
				Return (m_ForeignKeyToColumnMappings)
			End Get
		End Property

	End Class

End Namespace
