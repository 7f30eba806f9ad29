' A counting semaphore built on a plain integer guarded by Monitor. Acquire polls AcquireFreeSlot,
' which takes one slot under the lock when any is free, and Release gives it back. Each successful
' Acquire must be paired with exactly one Release.
Imports System.Diagnostics
Imports System.Threading
Public Class Semaphore
    Private freeSlots As Integer
    Private semaphoreName As String

    Public Sub New(ByVal threadLimit As Integer, ByVal name As String)
        ' threadLimit sets how many callers may hold a slot at once; Logs passes 1, making it a
        ' mutual-exclusion lock.
        Me.freeSlots = threadLimit
        Me.semaphoreName = name
    End Sub
    Friend Function getFreeSlots() As Integer
        Return Me.freeSlots
    End Function
    ''' <summary>
    ''' Polls once a millisecond. maxAttempts counts failed tries, and a value of 0 or less gives up
    ''' after one failure.
    ''' </summary>
    Public Function Acquire(ByVal maxAttempts As Integer) As Boolean
        Dim attempts As Integer = 0
        ' Each failed try counts one attempt. For example, maxAttempts 3 makes three tries with
        ' two sleeps between them before returning False.
        While Not AcquireFreeSlot()
            attempts = attempts + 1
            If attempts > 0 AndAlso attempts >= maxAttempts Then
                Return False
            End If
            Thread.Sleep(1)
        End While
        Return True
    End Function

    Private Function AcquireFreeSlot() As Boolean
        Dim acquired As Boolean = False
        Try
            Monitor.Enter(Me)
            ' The check and the decrement happen under one lock, so two callers cannot both take
            ' the last slot.
            If Me.freeSlots > 0 Then
                acquired = True
                Me.freeSlots = Me.freeSlots - 1
            End If
        Catch ex As Exception
            Debug.WriteLine("*** ERROR IN SEMAPHORE (feed parser)*** Type ex : " & ex.GetType().ToString() & " - Message : " & ex.Message)
        Finally
            Monitor.Exit(Me)
        End Try
        Return acquired
    End Function

    Public Sub Release()
        Try
            Monitor.Enter(Me)
            ' The count is raised with no upper bound, so an unmatched Release leaves more slots
            ' than threadLimit.
            Me.freeSlots = Me.freeSlots + 1
        Finally
            Monitor.Pulse(Me)
            Monitor.Exit(Me)
        End Try
    End Sub
End Class
