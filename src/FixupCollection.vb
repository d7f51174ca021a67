' Observable collection that ignores duplicate inserts and clears by removing items one at a time,
' raising a removal notification for each one.
Imports System.Collections.ObjectModel

Public Class FixupCollection(Of T)
	Inherits ObservableCollection(Of T)

	Protected Overrides Sub ClearItems()
		Dim items As New List(Of T)(Me)
		items.ForEach(Sub(item) MyBase.Remove(item))
	End Sub

	Protected Overrides Sub InsertItem(index As Integer, item As T)
		If Not MyBase.Contains(item) Then MyBase.InsertItem(index, item)
	End Sub

End Class
