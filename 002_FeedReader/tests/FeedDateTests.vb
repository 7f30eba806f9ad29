''' <summary>
''' Checks that FeedDate turns RSS and Atom date texts into UTC text in day/month/year order, and
''' that it falls back to the current UTC time when the text holds no date.
''' </summary>
Public Class FeedDateTests
    <Theory>
    <InlineData("Tue, 10 Jun 2003 04:00:00 +0200", "10/06/2003 02:00:00")>
    <InlineData("Tue, 10 Jun 2003 04:00:00 EST", "10/06/2003 09:00:00")>
    <InlineData("Tue, 10 Jun 2003 04:00:00 Y", "09/06/2003 16:00:00")>
    <InlineData("Tue, 10 Jun 03 04:00:00 GMT", "10/06/2003 04:00:00")>
    <InlineData("2003-12-13T18:30:02Z", "13/12/2003 18:30:02")>
    <InlineData("2003-12-13T18:30:02+01:00", "13/12/2003 17:30:02")>
    <InlineData("2003-12-13T18:30:02.25+01:00", "13/12/2003 17:30:02")>
    Public Sub ConvertsRssAndAtomDatesToUtc(ByVal text As String, ByVal expected As String)
        ' Worked cases: 04:00 at +0200 is 02:00 UTC, and 04:00 EST is 09:00 UTC. The zone letter Y
        ' is taken as twelve hours ahead, so 04:00 on the 10th becomes 16:00 on the 9th.
        ' Fractional seconds are dropped.
        Assert.Equal(expected, New FeedDate(text, False).GetDate())
    End Sub

    <Fact>
    Public Sub FallsBackToNowAndReadsItsOwnFormat()
        Dim fallback As Date = FeedDate.StringToDateFR(New FeedDate("no date here", True).GetDate())
        Assert.InRange(Date.UtcNow.Subtract(fallback).TotalSeconds, 0, 5)
        ' getDateStringFR takes day, month, year, hour, minute and second in that order, and
        ' StringToDateFR must read its text back to the same Date.
        Assert.Equal(New Date(2007, 3, 5, 7, 8, 9), FeedDate.StringToDateFR(FeedDate.getDateStringFR(5, 3, 2007, 7, 8, 9)))
    End Sub
End Class
