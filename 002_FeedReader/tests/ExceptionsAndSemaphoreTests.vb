''' <summary>
''' Checks two helpers. ExceptionCollection rejects an exception whose message it already holds: it
''' returns -1 instead of an index and keeps the first instance. Semaphore refuses a further acquire
''' once its slots are taken, until Release frees one.
''' </summary>
Public Class ExceptionsAndSemaphoreTests
    <Fact>
    Public Sub ExceptionCollectionKeepsOneExceptionPerMessage()
        Dim exceptions As New ExceptionCollection
        Dim first As New Exception("bad date")

        Assert.Equal(0, exceptions.Add(first))
        Assert.Equal(-1, exceptions.Add(New Exception("bad date")))
        Assert.Equal(1, exceptions.Count)
        Assert.Same(first, exceptions.GetLastException)
    End Sub

    <Fact>
    Public Sub SemaphoreGivesNoMoreSlotsThanItsLimitUntilRelease()
        Dim slots As New Semaphore(2, "test")

        Assert.True(slots.Acquire(1))
        Assert.True(slots.Acquire(1))
        Assert.False(slots.Acquire(3))
        slots.Release()
        Assert.True(slots.Acquire(1))
    End Sub
End Class
