' The download timer builds a trackpoints poll URL from the team list and the crew ID, then hands
' it to a BackgroundWorker that fetches the body off the UI thread. The completion handler parses
' the JSON, adds unseen points to DT1 and to per-member track files, and then ProcessNewData
' refreshes the selected pilot's readouts. A shared rate-limit backoff is checked before every
' request, armed by a rate-limited HTTP reply and reset by any successful one. The last URL, body
' and error are kept in fields for the stream view, while TimerDraw redraws pilot and crew dots on
' its own interval.
Imports System.Globalization
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

Imports oziTarget

Partial Public Class TrackingFrm
    'Timers*****************************************************************
    Private Sub TimerDownload_Tick(sender As Object, e As EventArgs) Handles TimerDownload.Tick

        ' Skips while the form is still loading, before any pilot has been chosen, and while
        ' tracking is paused.
        If loading Then Exit Sub
        If firstRun OrElse paused Then Exit Sub

        'demo is over
        If Not oziTarget.ext2 Then
            ErrorMsg.Text = "Live Tracking not registered or expired"
            ErrorMsg.BackColor = Color.NavajoWhite
            paused = True
            Exit Sub
        End If

        ' An empty team list leaves nothing to poll unless crew tracking adds the crew ID.
        If Plist.Rows.Count < 1 And My.Settings.CrewTracking = False Then Exit Sub

        'time stamp for timeing download
        timestamp = System.DateTime.Now.ToUniversalTime
        warningcolour()
        ' While the backoff is active no request is made; the wait text goes on the status line
        ' and is also stored as the last error so the stream view shows the same reason.
        If _downloadRateLimitBackoff.IsActive(System.DateTime.UtcNow) Then
            R.BackColor = Color.Orange
            ErrorMsg.Text = _downloadRateLimitBackoff.FormatWaitingStatus("Download", System.DateTime.UtcNow)
            ErrorMsg.BackColor = Color.NavajoWhite
            lastTrackingDownloadError = ErrorMsg.Text
            RefreshStreamIfVisible()
            Exit Sub
        End If

        ReqData()
    End Sub

    ''' <summary>
    ''' Flags a stale fix. The age is timestamp minus LastTime, compared with the timeout setting in
    ''' seconds, and the warning is suppressed while the settings window is open. With a timeout of
    ''' 60, a fix 75 s old turns the panel pink, while one 45 s old restores the default colour.
    ''' </summary>
    Private Sub warningcolour()

        Dim timeWarningColour As Color = Color.HotPink
        Dim defaultColour As Color = SystemColors.Control

        ' With the warning switched off the panel is reset, so an earlier pink does not stay.
        If Not My.Settings.TOWarning Then
            FlowLayoutPanel1.BackColor = defaultColour
            Exit Sub
        End If

        'warning for late time_out
        age = timestamp - LastTime
        If age.TotalSeconds > My.Settings.timeout And Not SettingsOpen() Then
            FlowLayoutPanel1.BackColor = timeWarningColour
            R.BackColor = Color.Gainsboro
        Else
            FlowLayoutPanel1.BackColor = defaultColour
        End If
    End Sub

    ''' <summary>
    ''' Starts at most one download; a tick that arrives while the worker is still busy is dropped,
    ''' not queued.
    ''' </summary>
    Private Sub ReqData()
        ' Repeats the backoff test so ReqData itself never starts a request during a wait.
        If _downloadRateLimitBackoff.IsActive(System.DateTime.UtcNow) Then Exit Sub

        Dim url As String = BuildTrackpointsPollUrl()
        ' An empty URL means no ID qualified for polling.
        If String.IsNullOrEmpty(url) Then Exit Sub

        webError = False

        'Website download in Separate thread keeps responsive GUI. Calls BackgroundGetData_Dowork
        If BackgroundGetData.IsBusy <> True Then
            ' sw1 runs from here until the completion handler, which shows the elapsed time in
            ' time1.
            sw1.Reset()
            sw1.Start()
            ' The previous round's body and error are cleared, so the stream view does not show
            ' stale data next to the new URL.
            lastTrackingRequestUrl = url
            lastTrackingResponseBody = ""
            lastTrackingDownloadError = ""
            RefreshStreamIfVisible()
            BackgroundGetData.RunWorkerAsync(url)
        End If

    End Sub

    ''' <summary>
    ''' Turns the DLtime setting, in seconds, into milliseconds after clamping it to the min and max
    ''' constants, so a DLtime of 0 becomes the minimum.
    ''' </summary>
    Private Function GetTrackingDownloadTimeoutMs() As Integer
        Dim timeoutSeconds As Integer = Convert.ToInt32(My.Settings.DLtime)

        If timeoutSeconds < TrackingDownloadTimeoutMinSeconds Then timeoutSeconds = TrackingDownloadTimeoutMinSeconds
        If timeoutSeconds > TrackingDownloadTimeoutMaxSeconds Then timeoutSeconds = TrackingDownloadTimeoutMaxSeconds

        Return timeoutSeconds * 1000
    End Function

    ''' <summary>
    ''' Produces the base URL plus "trackpoints?p1=..&amp;p2=..", numbering only accepted IDs so the
    ''' sequence has no gaps. Deleted rows, rows without retrieve, IDs shorter than 2 characters and
    ''' case-insensitive duplicates are skipped; rows encoding to A, a and B give p1=A&amp;p2=B. The
    ''' base is appended as is, so the setting must already end with the path separator.
    ''' </summary>
    Private Function BuildTrackpointsPollUrl() As String
        Dim baseUrl As String = My.Settings.TrackingServer
        Dim pollIds As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim urlBuilder As New StringBuilder()
        Dim pointCount As Integer = 0

        urlBuilder.Append(baseUrl)
        urlBuilder.Append("trackpoints?")

        For Each teamRow As DS1.teamDTRow In Plist.Rows
            If teamRow.RowState = DataRowState.Deleted Then Continue For
            If Not teamRow.retrieve Then Continue For

            Dim pollID As String = common.EncodeID(teamRow.PID, teamRow.PC)
            ' HashSet.Add returns False for a duplicate, so this single test both rejects repeats
            ' and records the new ID.
            If pollID.Length < 2 OrElse Not pollIds.Add(pollID) Then Continue For

            If pointCount > 0 Then urlBuilder.Append("&")
            pointCount += 1
            urlBuilder.Append("p")
            urlBuilder.Append(pointCount)
            urlBuilder.Append("=")
            urlBuilder.Append(Uri.EscapeDataString(pollID))
        Next

        ' The crew ID always goes last and is left out if a team row already produced the same ID.
        If My.Settings.CrewTracking AndAlso CrewID.Length >= 2 AndAlso pollIds.Add(CrewID) Then
            If pointCount > 0 Then urlBuilder.Append("&")
            pointCount += 1
            urlBuilder.Append("p")
            urlBuilder.Append(pointCount)
            urlBuilder.Append("=")
            urlBuilder.Append(Uri.EscapeDataString(CrewID))
        End If

        ' No usable ID gives an empty string, which ReqData treats as nothing to request.
        If pointCount = 0 Then
            Return String.Empty
        End If

        Return urlBuilder.ToString()
    End Function
    'webthread
    Private Sub BackgroundGetData_DoWork_Download(sender As Object, e As DoWorkEventArgs) Handles BackgroundGetData.DoWork
        ' Runs on the worker thread, so it touches no controls; results reach the UI through
        ' e.Result, with webError and lastTrackingDownloadError as side fields.
        Dim arg As String = CType(e.Argument, String)
        webError = False
        Dim downloadResult As New TrackingDownloadResult()

        Try
            Dim request = CType(WebRequest.Create(arg), HttpWebRequest)
            ' Each poll opens a fresh connection with no 100-continue handshake and no proxy.
            request.KeepAlive = False
            request.ServicePoint.Expect100Continue = False
            request.Proxy = Nothing
            ' The same clamped value limits both connecting and reading the body.
            Dim timeoutMs As Integer = GetTrackingDownloadTimeoutMs()
            request.Timeout = timeoutMs
            request.ReadWriteTimeout = timeoutMs

            ' GetResponse throws WebException for error statuses, so this branch only sees
            ' successful replies.
            Using response As HttpWebResponse = CType(request.GetResponse, HttpWebResponse)
                downloadResult.HttpStatusCode = CType(response.StatusCode, Integer)

                Using stream As New StreamReader(response.GetResponseStream)
                    downloadResult.Body = stream.ReadToEnd()
                End Using

                downloadResult.Success = True
            End Using

        Catch ex As System.Net.WebException
            webError = True
            downloadResult.Success = False
            downloadResult.ErrorMessage = ex.Message
            ' A timeout is recorded separately so a clearer message can replace ex.Message when no
            ' response came back.
            downloadResult.TimedOut = ex.Status = WebExceptionStatus.Timeout

            Dim errorResponse As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
            If errorResponse IsNot Nothing Then
                downloadResult.HttpStatusCode = CType(errorResponse.StatusCode, Integer)
                ' A rate-limited status arms the backoff with the error response and DLtime, and
                ' the message becomes "HTTP " plus the code.
                downloadResult.RateLimited = TrackingHttpRateLimitBackoff.IsRateLimitStatusCode(downloadResult.HttpStatusCode)
                If downloadResult.RateLimited Then
                    _downloadRateLimitBackoff.RegisterRateLimitedResponse(errorResponse, Convert.ToInt32(My.Settings.DLtime))
                    downloadResult.ErrorMessage = "HTTP " & downloadResult.HttpStatusCode.ToString(CultureInfo.InvariantCulture)
                End If
                ' The error response is closed here because only its status code is kept.
                errorResponse.Close()
            ElseIf downloadResult.TimedOut Then
                downloadResult.ErrorMessage = "Download timed out"
            End If
        Catch ex As Exception
            webError = True
            downloadResult.Success = False
            downloadResult.ErrorMessage = ex.Message
        End Try

        e.Result = downloadResult
        ' Only failures with a message overwrite the error text; a success keeps the empty value
        ' set in ReqData.
        If Not downloadResult.Success AndAlso Not String.IsNullOrEmpty(downloadResult.ErrorMessage) Then
            lastTrackingDownloadError = "Download failed: " & downloadResult.ErrorMessage
        End If

    End Sub

    ''' <summary>
    ''' Runs on the UI thread when the download ends. New points (not already stored with the same
    ''' ID and R, and not older than ignoreBefore) go into DT1 and onto their member's track file;
    ''' then the chosen pilot's display follows. A failure, or a body that does not parse, adds
    ''' nothing and is shown on the status line.
    ''' </summary>
    Private Sub BackgroundGetData_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundGetData.RunWorkerCompleted
        sw1.Stop()
        ' Download round-trip time in milliseconds, measured from the start in ReqData.
        time1.Text = sw1.Elapsed.TotalMilliseconds
        Dim downloadResult As TrackingDownloadResult = CType(e.Result, TrackingDownloadResult)
        Dim points As List(Of ResultData) = Nothing

        If downloadResult.Success Then
            ' The backoff is reset on any successful HTTP reply, even if the body then fails to
            ' parse.
            _downloadRateLimitBackoff.RegisterSuccess()
            lastTrackingResponseBody = downloadResult.Body
            Try
                ' Times stay as the server wrote them, so TS keeps its invariant ISO form.
                points = JsonConvert.DeserializeObject(Of List(Of ResultData))(downloadResult.Body, New JsonSerializerSettings With {.DateParseHandling = DateParseHandling.None})
                ' A body of JSON null deserializes to Nothing, which is reported as an empty
                ' answer.
                If points Is Nothing Then lastTrackingDownloadError = "Download failed: empty answer"
            Catch ex As Exception
                webError = True
                lastTrackingDownloadError = "Download failed: " & ex.Message
            End Try
        End If

        ' points is still Nothing after a failed download or a failed parse; a rate-limited reply
        ' shows the wait text instead of the stored error.
        If points Is Nothing Then
            If downloadResult.RateLimited Then
                ErrorMsg.Text = _downloadRateLimitBackoff.FormatWaitingStatus("Download", System.DateTime.UtcNow)
            Else
                ErrorMsg.Text = lastTrackingDownloadError
            End If
            ErrorMsg.BackColor = Color.NavajoWhite
            R.BackColor = Color.Gainsboro
            RefreshStreamIfVisible()
            Exit Sub
        End If

        For Each point As ResultData In points
            Dim pointTime As DateTime
            Dim pointId As Integer
            Dim lat As Double
            Dim lon As Double
            ' Times are read with the invariant culture; a value without an offset is taken as
            ' UTC, and one with an offset is converted, so +02:00 ends up two hours earlier.
            If Not DateTime.TryParse(point.TimeStampUTC, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, pointTime) Then Continue For
            ' Points older than the ignoreBefore cutoff and points whose id is not an integer are
            ' dropped.
            If pointTime < ignoreBefore OrElse Not Integer.TryParse(point.id, pointId) Then Continue For
            ' ID plus R identifies a point, so a poll that returns points already stored adds
            ' nothing twice.
            If DS1.DT1.Select(common.DataViewFilterEquals("ID", point.Pilot) & " AND R = " & pointId).Length > 0 Then Continue For

            ' Values are added by position, so this order must match the DT1 column order; TS
            ' keeps the server's string and R gets the parsed integer.
            DS1.DT1.Rows.Add(point.Pilot, point.TimeStampUTC, pointId, point.lat, point.lon, point.alt, point.dir, point.spd, point.wp, point.wlat, point.wlon, point.wdtg, point.wbrg, point.wete, point.fwalt, point.fwdir, point.fwspd)

            ' Only members whose track file SetFiles prepared get the point appended.
            Dim trackFile As String = appData & point.Pilot & ".plt"
            ' Coordinates are parsed with the invariant culture; a point with unparseable lat or
            ' lon stays in DT1 but is not written to the file, and Val gives 0 for a non-numeric
            ' altitude.
            If File.Exists(trackFile) AndAlso Double.TryParse(point.lat, NumberStyles.Float, CultureInfo.InvariantCulture, lat) AndAlso Double.TryParse(point.lon, NumberStyles.Float, CultureInfo.InvariantCulture, lon) Then
                LocalAddLine(trackFile, lat, lon, Val(point.alt), 0)
            End If
        Next

        ' Runs once after all new points are in, so the display reflects the whole batch.
        ProcessNewData()
        ErrorMsg.Text = "" : ErrorMsg.BackColor = Color.Silver
        ' The indicator turns orange after a good round but stays as it is while paused.
        If Not paused Then R.BackColor = Color.Orange
        RefreshStreamIfVisible()
    End Sub

    ''' <summary>
    ''' This fallback searches all rows regardless of the view filter and picks the newest parseable
    ''' TS for the ID, matched case-insensitively. On equal times the later row wins. It returns
    ''' Nothing when there is no match.
    ''' </summary>
    Private Function FindLatestTrackRowView(pilotId As String) As DataRowView
        Dim latestRow As DataRow = Nothing
        Dim latestTime As DateTime = DateTime.MinValue

        For Each row As DataRow In Me.DS1.DT1.Rows
            If row.RowState = DataRowState.Deleted Then
                Continue For
            End If

            If Not String.Equals(row.Item("ID").ToString, pilotId, StringComparison.OrdinalIgnoreCase) Then
                Continue For
            End If

            Dim rowTime As DateTime
            If Not DateTime.TryParse(row.Item("TS").ToString(), CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, rowTime) Then
                Continue For
            End If

            If rowTime >= latestTime Then
                latestTime = rowTime
                latestRow = row
            End If
        Next

        If latestRow Is Nothing Then
            Return Nothing
        End If

        ' The shared DefaultView holds the filter that found nothing, so an unfiltered view is
        ' searched.
        For Each dataRowView As DataRowView In New DataView(Me.DS1.DT1)
            ' DataRowView is matched by reference to the row, because the new view wraps the same
            ' DT1 rows.
            If Object.ReferenceEquals(dataRowView.Row, latestRow) Then
                Return dataRowView
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Shows the newest row for iPilot.PID. The shared DefaultView is re-filtered to that ID and
    ''' sorted by TS descending, so item 0 is the newest and Current keeps this filter afterwards.
    ''' The readouts are rebuilt only when the row count has changed or forceRefresh is set.
    ''' </summary>
    Private Sub ProcessNewData(Optional forceRefresh As Boolean = False)

        If String.IsNullOrEmpty(iPilot.PID) Then Exit Sub
        Dim newPilot As String = iPilot.PID

        Current = Me.DS1.DT1.DefaultView
        Current.RowFilter = common.DataViewFilterEquals("ID", newPilot)
        Current.Sort = "TS DESC"

        Dim currentRowView As DataRowView = Nothing
        Dim visibleCount As Integer = Current.Count
        If visibleCount > 0 Then
            currentRowView = Current.Item(0)
        Else
            ' During colliding PIDs, the stable row may be outside the active dot filter.
            currentRowView = FindLatestTrackRowView(newPilot)
            If currentRowView Is Nothing Then
                Exit Sub
            End If
            ' The fallback counts as one row, so a second fallback in a row exits at the count
            ' test unless the refresh is forced.
            visibleCount = 1
        End If

        ' Rows are never added twice, so the count grows only with new points: 12 rows last time
        ' and 12 now exits, and a 13th point refreshes.
        If Not forceRefresh AndAlso lastcount = visibleCount Then
            Exit Sub
        End If

        lastcount = visibleCount
        ' All fields are copied as strings; the parsing below decides what can be shown.
        lastPilot.TimeStampUTC = currentRowView.Item("TS").ToString
        lastPilot.Pilot = currentRowView.Item("ID").ToString
        lastPilot.alt = currentRowView.Item("alt").ToString
        lastPilot.dir = currentRowView.Item("dir").ToString
        lastPilot.spd = currentRowView.Item("spd").ToString
        lastPilot.lat = currentRowView.Item("lat").ToString
        lastPilot.lon = currentRowView.Item("lon").ToString
        lastPilot.wp = currentRowView.Item("wp").ToString
        lastPilot.wlat = currentRowView.Item("wlat").ToString
        lastPilot.wlon = currentRowView.Item("wlon").ToString
        lastPilot.wdtg = currentRowView.Item("wdtg").ToString
        lastPilot.wbrg = currentRowView.Item("wbrg").ToString
        lastPilot.wete = currentRowView.Item("wete").ToString

        Try
            Dim alt As Double

            ' Double.TryParse here uses the thread culture that Load sets to English, so a '.'
            ' decimal is expected.
            If Double.TryParse(lastPilot.alt, alt) Then
                Me.Alt_lbl.Text = "ALT (" & _AltUnits & ")"
                alt = displayAltitude(alt)
                ' The "#" format rounds to a whole number, and an altitude of exactly 0 shows as
                ' empty text.
                Me.ALT_data.Text = Format(alt, "#")
            Else
                Me.ALT_data.Text = "--"
            End If

            Dim dir As Double

            If Double.TryParse(lastPilot.dir, dir) Then
                If _magTrue = "Magnetic" Then
                    Me.HDG_lbl.Text = "HDG - M"
                Else
                    Me.HDG_lbl.Text = "HDG - T"
                End If
                dir = common.MagOrTrue2(dir)
                Me.HDG_data.Text = Format(dir, "#") & Chr(176)
            Else
                Me.HDG_data.Text = "--"
            End If

            Dim spd As Double
            If Double.TryParse(lastPilot.spd, spd) Then
                Me.SPD_lbl.Text = "SPD (" & _SpeedUnits & ")"
                spd = speedConv(spd)
                ' Speed is shown with at most one decimal place.
                Me.SPD_data.Text = Format(spd, "#.#")
            Else
                Me.SPD_data.Text = "--"
            End If

            If My.Settings.ShowWptData Then
                If lastPilot.wp <> "" Then
                    Me.WPT_Data.Text = lastPilot.wp
                Else
                    Me.WPT_Data.Text = "--"
                End If

                Dim dtgValue As Double
                ' With metric units the label depends on the raw wdtg: 12000 gives the Km label
                ' and 8000 gives the m label.
                If Double.TryParse(lastPilot.wdtg, dtgValue) Then
                    Dim conv As Double = CDbl(Dtg(dtgValue))
                    If _DTGUnits = "Nm" Then
                        Me.DTG_lbl.Text = "DTG - (Nm)"
                        Me.DTG_data.Text = conv
                    Else
                        If dtgValue > 10000 Then
                            Me.DTG_lbl.Text = "DTG - (Km)"
                            Me.DTG_data.Text = conv
                        Else
                            Me.DTG_lbl.Text = "DTG - (m)"
                            Me.DTG_data.Text = conv
                        End If
                    End If
                Else
                    Me.DTG_data.Text = "--"
                End If

                Dim brg As Double
                If Double.TryParse(lastPilot.wbrg, brg) Then
                    If _magTrue = "Magnetic" Then
                        Me.BRG_lbl.Text = "BRG - M"
                    Else
                        Me.BRG_lbl.Text = "BRG - T"
                    End If
                    brg = common.MagOrTrue2(brg)
                    Me.BRG_Data.Text = Format(brg, "#") & Chr(176)
                Else
                    Me.BRG_Data.Text = "--"
                End If

                ' "99999" marks a missing ETE; any other integer is read as seconds and shown as a
                ' duration, so 3725 displays as 01:02:05.
                If lastPilot.wete = "99999" Then
                    ETE_data.Text = "--:--"
                Else
                    Dim ete As Integer
                    If Integer.TryParse(lastPilot.wete, ete) Then
                        Dim elapsedTime As TimeSpan = TimeSpan.FromSeconds(ete)
                        ETE_data.Text = elapsedTime.Duration.ToString
                    Else
                        ETE_data.Text = "--:--"
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        ' Runs even when a readout failed to parse, because the Try above swallows every
        ' exception.
        FlightWindUpdate()

        PrevPilot = pilot
        ' LastTime takes the newest TS, which warningcolour uses on the next download tick to
        ' measure the age of the fix.
        LastTime = lastPilot.TimeStampUTC

    End Sub

    ''' <summary>
    ''' Runs on its own interval, apart from downloads, and draws only when the Live setting is on.
    ''' The time spent is shown in SW2_lbl.
    ''' </summary>
    Private Sub TimerDraw_Tick(sender As Object, e As EventArgs) Handles TimerDraw.Tick

        sw2.Reset()
        sw2.Start()

        If loading Then Exit Sub
        If firstRun OrElse paused OrElse Not My.Settings.Live Then Exit Sub

        If My.Settings.CrewTracking Then ProcessCrewDot()

        ProcessPilotDot()
        ' trackFileReady is set whenever a pilot is selected, before DrawPilot runs.
        If Not String.IsNullOrEmpty(iPilot.PID) Then trackFileReady = True
        DrawPilot()
        DrawCrew()

        sw2.Stop()
        Me.SW2_lbl.Text = sw2.Elapsed.TotalMilliseconds
    End Sub

End Class
