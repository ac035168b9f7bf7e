Imports System.Net
Imports Tracking

Public Class DownloadTests
    Inherits PluginTest

    ''' <summary>
    ''' The second line is the one the tests expect on screen: dir 285, wp TP1, wbrg 277, and wete
    ''' 690 seconds shown as 00:11:30 (11 × 60 + 30 = 690).
    ''' </summary>
    Private Shared ReadOnly AnnaPoints As String() = {
        PointLine("PIL01", 2, 46.611, ", ""alt"": ""1260"", ""dir"": ""279"""),
        PointLine("PIL01", 1, 46.6125, ", ""alt"": ""1330"", ""spd"": ""34"", ""dir"": ""285"", ""wp"": ""TP1"", ""wdtg"": ""6550"", ""wbrg"": ""277"", ""wete"": ""690""")}

    ''' <summary>Anna (PIL01) is the team; the form is open and its first download (Anna chosen at start) is done.</summary>
    Protected Sub OpenForAnna(points As String(), Optional perMinute As Integer = 0)
        WriteTeamList({"PIL01", "Anna"})
        StartServer(points, perMinute)
        OpenForm()
        ' Waiting for exactly one logged request and an idle worker makes later request counts
        ' start from a settled first download.
        Assert.True(Pump(Function() Requests().Length = 1 AndAlso Not Form.BackgroundGetData.IsBusy))
    End Sub

    ''' <summary>The request lines the stand-in server logged.</summary>
    Protected Function Requests() As String()
        ' Only lines starting "GET " count as requests; any other lines in MapLog are skipped.
        Return MapLog.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("GET ")).ToArray()
    End Function

    <Fact>
    Public Sub ChoosingAPilotDownloadsAndShowsItsLatestPoint()
        ' The server starts with no points, so the first download leaves the fields at "--"; the
        ' points written next can only reach the form through the download that choosing the pilot
        ' starts.
        OpenForAnna({})
        Assert.Equal("--", Form.HDG_data.Text)
        File.WriteAllLines(PointsFile, AnnaPoints)
        ChoosePilot("Anna")
        Assert.True(Pump(Function() Form.HDG_data.Text <> "--"))
        With Form
            Assert.Equal(2, Requests().Length)
            Assert.NotEqual("--", .ALT_data.Text)
            Assert.NotEqual("--", .SPD_data.Text)
            Assert.Equal("285°", .HDG_data.Text)
            Assert.Equal("TP1", .WPT_Data.Text)
            Assert.Equal("277°", .BRG_Data.Text)
            Assert.NotEqual("--", .DTG_data.Text)
            Assert.Equal("00:11:30", .ETE_data.Text)
        End With
    End Sub

    <Fact>
    Public Sub UnregisteredTickStopsDownloads()
        OpenForAnna(AnnaPoints)
        Form.dLoad.Value = 1
        ' The stub's Registration.ext2 is always False, so the first tick shows this message; the
        ' extra 2.5 s wait then checks that no further request follows it.
        Assert.True(Pump(Function() Form.ErrorMsg.Text = "Live Tracking not registered or expired", 3000))
        Pump(Function() False, 2500)
        Assert.Single(Requests())
    End Sub

    <Fact>
    Public Sub RateLimitedAnswerPausesRequests()
        ' With one request allowed per minute, the request that choosing the pilot starts gets the
        ' rate-limit answer. Turning pause on and off again must not send a third request within
        ' 500 ms.
        OpenForAnna(AnnaPoints, perMinute:=1)
        ChoosePilot("Anna")
        Assert.True(Pump(Function() Form.ErrorMsg.Text.StartsWith("Download paused (server rate limit)")))
        Form.PauseB.Checked = True
        Form.PauseB.Checked = False
        Pump(Function() False, 500)
        Assert.Equal(2, Requests().Length)
    End Sub

    <Fact>
    Public Sub PauseHoldsRequestsAndResumeFetchesNewPoints()
        OpenForAnna(AnnaPoints)
        Form.PauseB.Checked = True
        Assert.Equal(Color.Red, Form.R.BackColor)
        File.AppendAllLines(PointsFile, {PointLine("PIL01", 0, 46.62, ", ""dir"": ""300""")})
        ' While paused, the appended point must not be fetched. Resuming fetches at once, which is
        ' why HDG turns to 300° with only one more request.
        Pump(Function() False, 300)
        Assert.Single(Requests())
        Form.PauseB.Checked = False
        Assert.True(Pump(Function() Form.HDG_data.Text = "300°"))
        Assert.Equal(2, Requests().Length)
    End Sub

    <Fact>
    Public Sub EachPointIsStoredOnceAndOldPointsAreDropped()
        OpenForAnna({PointLine("PIL01", 7 * 60, 46.6, ", ""dir"": ""90"""), AnnaPoints(1)})
        Form.PauseB.Checked = True
        Form.PauseB.Checked = False
        Assert.True(Pump(Function() Requests().Length = 2 AndAlso Not Form.BackgroundGetData.IsBusy))
        Assert.Equal("285°", Form.HDG_data.Text)
        ' The track file has a six-line header, so seven lines means one stored point. The point
        ' passed with 7 * 60 is dropped, and the second point, downloaded twice, is kept once.
        Assert.Equal(7, File.ReadAllLines(AppData & "PIL01.plt").Length)
        Form.Close()
        Dim saved As New DS1()
        ' The file is read after Close, so the test relies on closing the form to write it.
        saved.ReadXml(AppData & "TrackingDS.xml")
        Assert.Single(saved.DT1.Rows)
    End Sub

    <Fact>
    Public Sub UnparsableAnswerIsShownAsFailureAndAddsNothing()
        Dim url = "http://127.0.0.1:" & FreePort() & "/"
        Using http As New HttpListener()
            http.Prefixes.Add(url)
            http.Start()
            Dim answer As New Threading.Thread(
                Sub()
                    Try
                        ' Every request gets an HTML body. The loop ends when End Using disposes
                        ' the listener and GetContext throws, which the empty Catch absorbs.
                        Do
                            Dim c = http.GetContext()
                            Dim body = Text.Encoding.UTF8.GetBytes("<html>busy</html>")
                            c.Response.OutputStream.Write(body, 0, body.Length)
                            c.Response.Close()
                        Loop
                    Catch
                    End Try
                End Sub) With {.IsBackground = True}
            answer.Start()
            WriteTeamList({"PIL01", "Anna"})
            Global.Tracking.My.MySettings.Default("TrackingServer") = url
            OpenForm()
            Assert.True(Pump(Function() Form.ErrorMsg.Text.StartsWith("Download failed")))
            Assert.Equal("--", Form.HDG_data.Text)
            ' Six lines is the header alone: the failed answer added no point.
            Assert.Equal(6, File.ReadAllLines(AppData & "PIL01.plt").Length)
        End Using
    End Sub

    <Fact>
    Public Sub PollUrlAsksForEachMemberOnceAndForTheCrew()
        Global.Tracking.My.MySettings.Default.CrewTracking = True
        ' "pil 01" and "X" must add no pN entry. The trailing space in the expected line, before
        ' the protocol, proves the query stops after p2.
        WriteTeamList({"PIL01", "Anna"}, {"pil 01", "Anna again"}, {"X", "Short"})
        StartServer(AnnaPoints)
        OpenForm()
        Assert.True(Pump(Function() Requests().Length = 1 AndAlso Not Form.BackgroundGetData.IsBusy))
        Assert.StartsWith("GET /otm/api/v1/trackpoints?p1=PIL01&p2=PC-CREW1 ", Requests()(0))
        Form.Close()
        WriteTeamList({"PIL01", "Anna"}, {"CREW1", "Crew", True})
        OpenForm()
        ChoosePilot("Anna")
        Assert.True(Pump(Function() Requests().Length = 2))
        Assert.StartsWith("GET /otm/api/v1/trackpoints?p1=PIL01&p2=PC-CREW1 ", Requests()(1))
    End Sub

End Class
