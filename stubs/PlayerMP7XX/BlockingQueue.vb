' Stands in for the player SDK: the command queue the loader thread waits on.
''' <summary>
''' A first-in first-out queue whose Dequeue waits until an item is there.
''' </summary>
Public Class BlockingQueue
    Private ReadOnly mQueue As New Queue(Of Object)

    Public Sub Enqueue(ByVal o As Object)
        SyncLock mQueue
            mQueue.Enqueue(o)
            Monitor.PulseAll(mQueue)
        End SyncLock
    End Sub

    Public Function Dequeue() As Object
        SyncLock mQueue
            While mQueue.Count = 0
                Monitor.Wait(mQueue)
            End While
            Return mQueue.Dequeue()
        End SyncLock
    End Function

    Public Sub Clear()
        SyncLock mQueue
            mQueue.Clear()
        End SyncLock
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            SyncLock mQueue
                Return mQueue.Count
            End SyncLock
        End Get
    End Property
End Class
