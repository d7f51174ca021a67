Imports System.Collections.ObjectModel

Namespace Global.Tormevo.Framework
    ''' <summary>
    ''' An ObservableCollection whose changes (add, insert, remove, replace, move, clear) are made
    ''' one at a time under a lock, so several threads can fill it.
    ''' </summary>
    Public Class ThreadSafeObservableCollection(Of T)
        Inherits ObservableCollection(Of T)

        ''' <summary>
        ''' The lock is private to each instance. Each override holds it only for its single base
        ''' call, so two changes never overlap.
        ''' </summary>
        Private ReadOnly m_Lock As New Object

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The base constructor takes in the starting items. No other thread can reach the
        ''' collection before construction ends.
        ''' </summary>
        Public Sub New(ByVal items As IEnumerable(Of T))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' Collection.Add also ends in InsertItem, so Add is serialized here too. The base method
        ''' raises CollectionChanged while the lock is held, so handlers run on the changing thread
        ''' inside the lock.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            SyncLock m_Lock
                MyBase.InsertItem(index, item)
            End SyncLock
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            SyncLock m_Lock
                MyBase.RemoveItem(index)
            End SyncLock
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            SyncLock m_Lock
                MyBase.SetItem(index, item)
            End SyncLock
        End Sub

        Protected Overrides Sub MoveItem(ByVal oldIndex As Integer, ByVal newIndex As Integer)
            SyncLock m_Lock
                MyBase.MoveItem(oldIndex, newIndex)
            End SyncLock
        End Sub

        ''' <summary>
        ''' A Clear from one thread waits for any insert, remove, set or move running on another
        ''' thread.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            SyncLock m_Lock
                MyBase.ClearItems()
            End SyncLock
        End Sub
    End Class
End Namespace
