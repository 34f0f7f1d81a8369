Imports System.IO

''' <summary>
''' Parsing of news dates, header lines, group lines, search matches and the options file.
''' Expected times are built with DateTimeOffset/ToLocalTime, so they hold in any time zone.
''' </summary>
Public Class ParsingTests

    ''' <summary>The local time of a moment given with its offset from UTC in hours.</summary>
    Private Function localOf(ByVal day As Integer, ByVal offsetHours As Integer) As DateTime
        ' Fixes the wall-clock time at 10:20:30 on the given December 2026 day, applies the offset
        ' and converts to the machine's zone; for example, day 15 with offset 8 is 02:20:30 UTC on
        ' 15 December, which is then shown in local time.
        Return New DateTimeOffset(2026, 12, day, 10, 20, 30, TimeSpan.FromHours(offsetHours)).LocalDateTime
    End Function

    ''' <summary>
    ''' getNewsDateTime must return local time for each header form and return DateTime.MinValue
    ''' instead of throwing when the text cannot be read.
    ''' </summary>
    <Fact>
    Public Sub NewsDateTimeIsReadInEachFormAsLocalTime()
        ' RFC 822 with a numeric offset, two-digit and one-digit day (1 and 15 Dec 2026 are Tuesdays)
        Assert.Equal(localOf(15, 8), Util.getNewsDateTime("Tue, 15 Dec 2026 10:20:30 +0800"))
        ' A one-digit day must parse the same way as a two-digit day.
        Assert.Equal(localOf(1, 8), Util.getNewsDateTime("Tue, 1 Dec 2026 10:20:30 +0800"))
        ' A negative offset moves the moment later: 10:20:30 at -0500 is 15:20:30 UTC.
        Assert.Equal(localOf(1, -5), Util.getNewsDateTime("Tue, 1 Dec 2026 10:20:30 -0500"))
        ' "PST", eight hours behind UTC
        Assert.Equal(localOf(15, -8), Util.getNewsDateTime("Tue, 15 Dec 2026 10:20:30 PST"))
        Assert.Equal(localOf(1, -8), Util.getNewsDateTime("Tue, 1 Dec 2026 10:20:30 PST"))
        ' The com.renritor.util version of Util, through getPossibleDateTime, must give the same
        ' result for the zone-name form.
        Assert.Equal(localOf(15, -8), com.renritor.util.Util.getPossibleDateTime("Tue, 15 Dec 2026 10:20:30 PST"))
        ' without weekday
        Assert.Equal(localOf(15, 8), Util.getNewsDateTime("15 Dec 2026 10:20:30 +08:00"))
        ' The offset may also be written with a colon, as in -05:00.
        Assert.Equal(localOf(1, -5), Util.getNewsDateTime("1 Dec 2026 10:20:30 -05:00"))
        ' blank, null and unreadable text give the default DateTime
        Assert.Equal(DateTime.MinValue, Util.getNewsDateTime(""))
        Assert.Equal(DateTime.MinValue, Util.getNewsDateTime(Nothing))
        ' Text that is not a date must give the default value rather than an exception, since an
        ' exception would fail the test.
        Assert.Equal(DateTime.MinValue, Util.getNewsDateTime("not a date"))
    End Sub

    <Fact>
    Public Sub HeadResponseJoinsContinuationLinesAndSplitsAtFirstColon()
        Dim header As New ArticleHeader
        ' This field exists before parsing, so the test can check that the True flag below removes
        ' it.
        header.addField("X-Old", "from an earlier article")
        Dim lines As New ArrayList(New String() {
            "Subject: Re: x: y",
            "From: Tester <tester@talmezo.test>",
            "References: <a@x.test>",
            " <b@x.test>",
            "  <c@x.test>",
            vbTab & "<d@x.test>",
            "Newsgroups: misc.test,misc.demo",
            "X-Empty:",
            "Message-ID: <m@x.test>",
            "."})
        ' True clears the existing fields before parsing.
        header.setFromHeadResponse(lines, True)

        Assert.Null(header.getFieldValue("X-Old"))
        ' Only the first colon splits name from value, so "Re: x: y" keeps its later colons, and
        ' the space after the first colon is dropped.
        Assert.Equal("Re: x: y", header.getFieldValue(ArticleHeader.SUBJECT))
        Assert.Equal("Tester <tester@talmezo.test>", header.getFieldValue(ArticleHeader.FROM))
        Assert.Equal("<a@x.test> <b@x.test>  <c@x.test>" & vbTab & "<d@x.test>", header.getFieldValue(ArticleHeader.REFERENCES))
        Assert.Equal("<m@x.test>", header.getFieldValue(ArticleHeader.MESSAGE_ID))
        ' getGroups splits the Newsgroups value at commas.
        Assert.Equal(New String() {"misc.test", "misc.demo"}, header.getGroups())
        ' A field with an empty value reads back as Nothing.
        Assert.Null(header.getFieldValue("X-Empty"))
        Assert.Null(header.getFieldValue("."))
        ' The header keeps the very list it was given, not a copy.
        Assert.Same(lines, header.getUneditedHeader())

        ' without clearing, fields already there keep their first value and new ones are added
        header.setFromHeadResponse(New ArrayList(New String() {"Subject: other", "Lines: 3"}), False)
        ' With False, a field that is already there keeps its first value.
        Assert.Equal("Re: x: y", header.getFieldValue(ArticleHeader.SUBJECT))
        Assert.Equal("3", header.getFieldValue(ArticleHeader.LINES))
    End Sub

    <Fact>
    Public Sub IPAddressIsFourNumbersBetweenDots()
        ' Both Util.isIPAddress and the com.renritor.util version must agree on every case.
        For Each isIP As Func(Of String, Boolean) In New Func(Of String, Boolean)() {AddressOf Util.isIPAddress, AddressOf com.renritor.util.Util.isIPAddress}
            Assert.True(isIP("127.0.0.1"))
            Assert.True(isIP("10.20.30.40"))
            Assert.False(isIP("1.2.3"))
            ' Dots alone are not enough: the four parts must be numbers.
            Assert.False(isIP("news.isp.co.uk"))
            Assert.False(isIP("localhost"))
            Assert.False(isIP(""))
        Next
    End Sub

    <Fact>
    Public Sub NewGroupsLineGivesNameBoundsAndPosting()
        Dim g As New Group
        ' The fields are name, last, first and flag, so the last number comes before the first.
        g.buildFromNewGroupsResponse("misc.test 4233 3000 y")
        Assert.Equal("misc.test", g.getName())
        Assert.Equal(4233, g.getLastMessageID())
        Assert.Equal(3000, g.getFirstMessageID())
        Assert.True(g.getPostingAllowed())

        ' an empty group (last below first), zero-padded as INN sends it
        Dim empty As New Group
        ' The last number, 0, is below the first, 1, so both bounds are reported as -1.
        empty.buildFromNewGroupsResponse("misc.empty 0000000000 0000000001 y")
        Assert.Equal("misc.empty", empty.getName())
        Assert.Equal(-1, empty.getLastMessageID())
        Assert.Equal(-1, empty.getFirstMessageID())
        Assert.True(empty.getPostingAllowed())

        ' Only a lowercase "y" allows posting, so "Y" counts as no; the numbers are read whatever
        ' the flag is.
        For Each flag As String In New String() {"n", "m", "Y"}
            Dim other As New Group
            other.buildFromNewGroupsResponse("misc.mod 12 5 " & flag)
            Assert.False(other.getPostingAllowed())
            Assert.Equal(12, other.getLastMessageID())
            Assert.Equal(5, other.getFirstMessageID())
        Next
    End Sub

    <Fact>
    Public Sub MatchedHonoursWholeWordAndCase()
        ' whole word needs whitespace on both sides
        Assert.True(Util.matched("say hello there", "hello", False, True))
        Assert.False(Util.matched("say helloworld there", "hello", False, True))
        ' A word at the start or end of the text has whitespace on one side only, so a whole-word
        ' search fails.
        Assert.False(Util.matched("hello there", "hello", False, True))
        Assert.False(Util.matched("say hello", "hello", False, True))
        Assert.True(Util.matched("say helloworld there", "hello", False, False))
        Assert.True(Util.matched("hello", "hello", False, False))
        ' case
        Assert.False(Util.matched("say HELLO there", "hello", True, False))
        Assert.True(Util.matched("say HELLO there", "hello", False, False))
        Assert.True(Util.matched("say HELLO there", "hello", False, True))
        Assert.False(Util.matched("say HELLO there", "hello", True, True))
        ' blank text or search gives no match
        Assert.False(Util.matched("", "hello", False, False))
        ' A search of Nothing gives no match and does not throw.
        Assert.False(Util.matched("say hello", Nothing, False, False))
    End Sub

    <Fact>
    Public Sub ConfigSurvivesSerializeAndDeserialize()
        freshStore()
        Dim cfg As Config = Config.instant
        cfg.deleteArticeExpireDay = 7
        cfg.downloadArticleLimitCount = -3
        cfg.isSavePostedArticle = False
        cfg.isSearchBody = True
        cfg.indentString = "| a=b"
        cfg.searchText = "needle"

        Dim stream As New MemoryStream()
        Dim writer As New StreamWriter(stream)
        Serializer.Serialize(cfg, writer)
        ' Without Flush, text still in the writer's buffer would be missing from ToArray.
        writer.Flush()
        Dim written As String = System.Text.Encoding.UTF8.GetString(stream.ToArray())
        Assert.Contains("indentString=| a=b" & Environment.NewLine, written)
        Assert.Contains("isSavePostedArticle=False" & Environment.NewLine, written)
        ' a Nothing field is not written
        Assert.DoesNotContain("registerCode=", written)

        freshStore()
        Assert.Equal(60, cfg.deleteArticeExpireDay)
        Assert.Null(cfg.searchText)
        ' Writing left the position at the end, so the stream is rewound before it is read.
        stream.Position = 0
        Serializer.Deserialize(cfg, New StreamReader(stream))
        Assert.Equal(7, cfg.deleteArticeExpireDay)
        Assert.Equal(-3, cfg.downloadArticleLimitCount)
        Assert.False(cfg.isSavePostedArticle)
        Assert.True(cfg.isSearchBody)
        Assert.Equal("| a=b", cfg.indentString)
        Assert.Equal("needle", cfg.searchText)
        ' fields not changed keep their values
        Assert.True(cfg.isQuoteOriginal)
        Assert.Equal("Tahoma", cfg.fontNameArticle)
        ' Config.instant is reset again so these changed values do not carry into other tests.
        freshStore()
    End Sub
End Class
