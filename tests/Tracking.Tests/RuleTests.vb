Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading.Tasks
Imports Tracking

Public Class RuleTests
    Inherits PluginTest

    ''' <summary>A real 429 answer, with the given header name/value pairs, from a listener on 127.0.0.1.</summary>
    Private Shared Function RateLimited(ParamArray headers As String()) As HttpWebResponse
        ' One request is answered on a free local port, so each call gets a real HTTP response
        ' carrying exactly the headers it was given.
        Dim url = "http://127.0.0.1:" & FreePort() & "/"
        Using listener As New HttpListener()
            listener.Prefixes.Add(url)
            listener.Start()
            ' GetContext blocks until the client's request arrives, so the answer is built on a
            ' background task while the request is made below.
            Dim answer = Task.Run(Sub()
                                      Dim response = listener.GetContext().Response
                                      response.StatusCode = 429
                                      ' Headers come as a flat list: an even index is a name and
                                      ' the next entry its value.
                                      For i = 0 To headers.Length - 1 Step 2
                                          response.AddHeader(headers(i), headers(i + 1))
                                      Next
                                      response.Close()
                                  End Sub)
            Try
                ' GetResponse throws WebException on a 429 status, and the response is read from
                ' the exception after the listener task has finished.
                WebRequest.Create(url).GetResponse().Close()
            Catch ex As WebException
                answer.Wait()
                Return CType(ex.Response, HttpWebResponse)
            End Try
        End Using
        ' Reached only when the request does not fail.
        Throw New InvalidOperationException("no 429")
    End Function

    Private Shared Function PauseAfter(backoff As TrackingHttpRateLimitBackoff, response As HttpWebResponse, interval As Integer) As Integer
        backoff.RegisterRateLimitedResponse(response, interval)
        ' Read immediately after registering, so the result is the whole pause, rounded up to
        ' whole seconds.
        Return backoff.GetRemainingSecondsCeiling(DateTime.UtcNow)
    End Function

    <Fact>
    Public Sub RateLimitPauseFollowsTheServersHint()
        ' A user's PC is seldom on UTC: an HTTP date must not be read as local time.
        Dim zone = Environment.GetEnvironmentVariable("TZ")
        ' Forcing a time zone away from UTC means an HTTP date read as local time would be off by
        ' hours; ClearCachedData makes TimeZoneInfo pick up the new zone.
        Environment.SetEnvironmentVariable("TZ", "Europe/Berlin")
        TimeZoneInfo.ClearCachedData()
        Try
            ' Seconds in Retry-After, an RFC 1123 date, seconds in RateLimit-Reset, a Unix time in
            ' X-RateLimit-Reset, and 5000 seconds, which is capped at 900.
            Dim cases = {
                (RateLimited("Retry-After", "120"), 120),
                (RateLimited("Retry-After", DateTime.UtcNow.AddSeconds(300).ToString("r")), 300),
                (RateLimited("RateLimit-Reset", "45"), 45),
                (RateLimited("X-RateLimit-Reset", CStr(DateTimeOffset.UtcNow.AddSeconds(200).ToUnixTimeSeconds())), 200),
                (RateLimited("Retry-After", "5000"), 900)}
            For Each c In cases
                ' The lower bound allows up to 2 seconds to pass between building a header and
                ' reading the pause; the 10-second interval must not override a server hint.
                Assert.InRange(PauseAfter(New TrackingHttpRateLimitBackoff(), c.Item1, 10), c.Item2 - 2, c.Item2)
            Next
        Finally
            Environment.SetEnvironmentVariable("TZ", zone)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutHintThePauseDoublesUpToTheCapUntilASuccess()
        Dim backoff As New TrackingHttpRateLimitBackoff()
        ' Without a hint the first pause is twice the 60-second interval and then doubles: 120,
        ' 240, 480, then 960, which is capped to 900.
        Assert.Equal({120, 240, 480, 900}, Enumerable.Range(1, 4).Select(Function(i) PauseAfter(backoff, RateLimited(), 60)).ToArray())
        Assert.Equal("Download paused (server rate limit); retry in 900s", backoff.FormatWaitingStatus("Download", DateTime.UtcNow))
        backoff.RegisterSuccess()
        Assert.False(backoff.IsActive(DateTime.UtcNow))
        ' After a success the pause is no longer active, but the status still reports that a rate
        ' limit happened.
        Assert.Equal("Download waiting after rate limit", backoff.FormatWaitingStatus("Download", DateTime.UtcNow))
        ' A success resets the doubling, so the next unhinted 429 pauses for 2 × 10 = 20 seconds.
        Assert.Equal(20, PauseAfter(backoff, RateLimited(), 10))
    End Sub

    <Fact>
    Public Sub CorruptFilesAreQuarantinedAndTheWindowStillStarts()
        ' The team list is cut off inside an open element, and the other three files are not
        ' well-formed either.
        File.WriteAllText(AppData & "TeamList.xml", "<DocumentElement><teamDT><PID>PIL01</PID><pilot>Anna</pilot><button>true</button></teamDT><teamDT>")
        For Each name In {"TrackingDS", "TrackingWR", "LastPilot"}
            File.WriteAllText(AppData & name & ".xml", "<broken")
        Next
        OpenForm()
        ' The window opens anyway with an empty team, so there are no pilot buttons.
        Assert.Equal("Select a pilot from the list to start tracking", Form.ErrorMsg.Text)
        Assert.Equal(0, Form.btnDGV.Rows.Count)
        ' Each unreadable file is renamed to its name plus ".xml.corrupt-" and a 14-digit suffix,
        ' and all four must appear.
        Dim quarantined = Directory.GetFiles(AppData).Select(Function(f) Regex.Match(Path.GetFileName(f), "^(\w+)\.xml\.corrupt-\d{14}$")).Where(Function(m) m.Success)
        Assert.Equal({"LastPilot", "TeamList", "TrackingDS", "TrackingWR"}, quarantined.Select(Function(m) m.Groups(1).Value).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub AtomicWriteKeepsTheOldFileWhenTheWriteFails()
        Dim target = AppData & "data.xml"
        TrackingPersistence.WriteXmlAtomically(Sub(p) File.WriteAllText(p, "first"), target)
        ' The writer writes part of its content and then fails; the exception reaches the caller,
        ' the old file keeps "first", and no ".tmp" file is left behind.
        Assert.Throws(Of IOException)(Sub() TrackingPersistence.WriteXmlAtomically(
                                          Sub(p)
                                              File.WriteAllText(p, "half")
                                              Throw New IOException("disk full")
                                          End Sub, target))
        Assert.Equal("first", File.ReadAllText(target))
        Assert.False(File.Exists(target & ".tmp"))
        ' A failed write does not block later ones.
        TrackingPersistence.WriteXmlAtomically(Sub(p) File.WriteAllText(p, "second"), target)
        Assert.Equal("second", File.ReadAllText(target))
    End Sub

    <Fact>
    Public Sub LastPilotIsSavedLoadedAndInferredFromTheNewestTrackFile()
        Dim store As New TrackingPersistence(AppData)
        ' The ID is stored normalised, and a name full of XML special characters round-trips; the
        ' empty second save does not overwrite the first.
        store.SaveLastPilot("pil 01", "Anna & <Ben> ""C""")
        store.SaveLastPilot("", "")
        Dim last = store.LoadLastPilot()
        Assert.Equal("PIL01", last.PID)
        Assert.Equal("Anna & <Ben> ""C""", last.Name)

        Dim team As New DS1.teamDTDataTable()
        ' Ben is the only member marked as a PC, so his track file carries the PC- prefix.
        For Each m In {({"PIL01", "Anna"}, False), ({"PIL02", "Ben"}, True), ({"PIL03", "Cleo"}, False)}
            Dim row = team.Rows.Add()
            row("PID") = m.Item1(0) : row("pilot") = m.Item1(1) : row("PC") = m.Item2
        Next
        File.WriteAllText(AppData & "PIL01.plt", "")
        File.WriteAllText(AppData & "PC-PIL02.plt", "")
        ' PIL01.plt is made an hour old, so PC-PIL02.plt is the newest file, and its prefix is
        ' mapped back to PIL02, which is Ben.
        File.SetLastWriteTimeUtc(AppData & "PIL01.plt", DateTime.UtcNow.AddHours(-1))
        Dim inferred = store.InferLastPilotFromTrackFiles(team)
        Assert.Equal("Ben", inferred.Name)
        Assert.Equal("PIL02", inferred.PID)
    End Sub

    <Fact>
    Public Sub CleanupDropsStaleTracksAndTheWindsNoTrackUses()
        Dim tracks As New DS1.DT1DataTable()
        ' Adds a track row with ID PIL01, a timestamp, an R number and the flight-wind altitude.
        Dim add = Sub(ts As String, r As Integer, fwalt As String) tracks.Rows.Add("PIL01", ts, r).Item("fwalt") = fwalt
        add(DateTime.UtcNow.AddHours(-10).ToString("o"), 1, "1500")
        add(DateTime.UtcNow.AddHours(-1).ToString("o"), 2, "2000")
        add("", 3, "")
        Dim winds As New Windreading.wRDataTable()
        For Each alt In {1500, 2000, 3000}
            winds.Rows.Add(alt, 0, 0)
        Next
        Dim store As New TrackingPersistence(AppData)
        ' With a 6-hour cutoff, the 10-hour row goes while the 1-hour row and the row with no
        ' timestamp stay; of the winds only 2000 is still used by a kept row, so 1500 and 3000 go.
        ' True reports a change; the second run finds nothing to drop and returns False.
        Assert.True(store.CleanupStaleData(tracks, winds, DateTime.UtcNow.AddHours(-6)))
        Assert.Equal({2, 3}, tracks.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("R"))))
        Assert.Equal({2000.0}, winds.Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("Alt"))))
        Assert.False(store.CleanupStaleData(tracks, winds, DateTime.UtcNow.AddHours(-6)))
    End Sub

    <Fact>
    Public Sub EncodeIDNormalisesMarksPCsAndMakesSafeFileNames()
        ' IDs are trimmed, stripped of inner spaces and upper-cased; the PC flag adds a PC-
        ' prefix; blank or Nothing gives an empty ID even for a PC; and "/" becomes "_".
        Assert.Equal("PIL01", common.EncodeID(" pil 01 ", False))
        Assert.Equal("PC-PIL01", common.EncodeID("pil01", True))
        Assert.Equal("", common.EncodeID(" ", True))
        Assert.Equal("", common.EncodeID(Nothing, False))
        Assert.Equal("A_B", common.EncodeID("a/b", False))
    End Sub

    <Fact>
    Public Sub PilotIdsMatchAndRowFiltersFindOneExactValue()
        ' Matching uses the same normalisation, never matches on a prefix, and treats two empty
        ' IDs as different.
        Assert.True(common.PilotIdsMatch("pil 01", "PIL01"))
        Assert.False(common.PilotIdsMatch("PIL01", "PIL012"))
        Assert.False(common.PilotIdsMatch("", ""))
        Assert.False(common.PilotIdsMatch(Nothing, " "))
        Dim tracks As New DS1.DT1DataTable()
        For Each id In {"O'Brien", "OBrien", "O'Brien2"}
            tracks.Rows.Add(id, "", 0)
        Next
        ' The apostrophe in the value must be escaped in the filter, which must find only the
        ' exact ID, not OBrien or O'Brien2.
        Dim view As New DataView(tracks) With {.RowFilter = common.DataViewFilterEquals("ID", "O'Brien")}
        Assert.Equal({"O'Brien"}, view.Cast(Of DataRowView)().Select(Function(r) CStr(r("ID"))))
    End Sub

End Class
