' Decides how long polling should pause after an upstream response that IsRateLimitStatusCode
' classifies as rate-limited. RegisterRateLimitedResponse turns the response into a delay and
' stores an absolute UTC resume time. IsActive, GetRemainingSecondsCeiling and FormatWaitingStatus
' compare a clock value the caller passes in against that time. RegisterSuccess clears both the
' resume time and the streak. A server hint from Retry-After or a reset header takes priority over
' exponential backoff, and the delay is clamped between the baseline interval and
' MaxBackoffSeconds either way.
Imports System.Globalization
Imports System.Net

''' <summary>
''' Tracks pauses after upstream HTTP rate limits (for example HTTP 429) so the tracking loop backs off fairly.
''' Combines Retry-After / X-RateLimit-Reset (when present) with exponential backoff capped by a hard maximum.
''' </summary>
Friend NotInheritable Class TrackingHttpRateLimitBackoff
    ''' <summary>
    ''' Hard upper bound, in seconds, applied to both server-suggested and computed delays.
    ''' </summary>
    Private Const MaxBackoffSeconds As Integer = 900

    ''' <summary>
    ''' Number of rate-limited responses since the last success; it sets the backoff exponent.
    ''' </summary>
    Private _consecutiveRateLimits As Integer
    ''' <summary>
    ''' MinValue means no pause, because IsActive is then false for any real clock value.
    ''' </summary>
    Private _resumeUtc As Date = Date.MinValue

    Friend Function IsActive(utcNow As Date) As Boolean
        Return utcNow < _resumeUtc
    End Function

    Friend Function GetRemainingSecondsCeiling(utcNow As Date) As Integer
        If Not IsActive(utcNow) Then Return 0
        Dim remaining = _resumeUtc - utcNow
        If remaining <= TimeSpan.Zero Then Return 0
        ' The remaining time is rounded up, so a caller never sees 0 while the pause is still
        ' active; 0.2 s left reports 1.
        Return Math.Max(1, CInt(Math.Ceiling(remaining.TotalSeconds)))
    End Function

    Friend Sub RegisterSuccess()
        _consecutiveRateLimits = 0
        _resumeUtc = Date.MinValue
    End Sub

    Friend Sub RegisterRateLimitedResponse(response As HttpWebResponse, configuredIntervalSeconds As Integer)
        ' The streak is read before it is incremented, so the first rate limit uses exponent 1,
        ' not 2.
        Dim delay = ComputeDelay(response, _consecutiveRateLimits, configuredIntervalSeconds)
        _consecutiveRateLimits += 1
        _resumeUtc = Date.UtcNow.Add(delay)
    End Sub

    Friend Function FormatWaitingStatus(directionLabel As String, utcNow As Date) As String
        Dim secs = GetRemainingSecondsCeiling(utcNow)
        If secs > 0 Then
            Return String.Format(CultureInfo.InvariantCulture, "{0} paused (server rate limit); retry in {1}s", directionLabel, secs)
        End If
        Return String.Format(CultureInfo.InvariantCulture, "{0} waiting after rate limit", directionLabel)
    End Function

    Friend Shared Function IsRateLimitStatusCode(statusCode As Integer) As Boolean
        ' 503 Service Unavailable is treated the same as 429.
        Return statusCode = 429 OrElse statusCode = CInt(HttpStatusCode.ServiceUnavailable)
    End Function

    Private Shared Function ComputeDelay(response As HttpWebResponse, failureStreakBeforeIncrement As Integer, configuredIntervalSeconds As Integer) As TimeSpan
        ' The configured interval is forced into 1..60; this baseline is also the floor of every
        ' delay.
        Dim baseline = CDbl(Math.Max(1, Math.Min(configuredIntervalSeconds, 60)))

        Dim serverSuggested As TimeSpan
        ' A usable server hint skips exponential backoff entirely.
        If TryGetServerSuggestedDelay(response, serverSuggested) Then
            Return ClampDelay(serverSuggested, CInt(baseline))
        End If

        ' Example with a 10 s interval: streak 0 gives 2^1·10 = 20 s, and streak 2 gives 80 s. The
        ' exponent stops at 6, so streak 5 or more gives 640 s. A 60 s interval at exponent 6
        ' gives 3840 s, which is clamped to 900.
        Dim exponent = Math.Min(failureStreakBeforeIncrement + 1, 6)
        Dim computedSeconds = Math.Max(baseline * Math.Pow(2, exponent), baseline * 2)
        Return TimeSpan.FromSeconds(ClampDelaySeconds(computedSeconds, CInt(baseline)))
    End Function

    Private Shared Function ClampDelay(delay As TimeSpan, configuredIntervalSeconds As Integer) As TimeSpan
        Return TimeSpan.FromSeconds(ClampDelaySeconds(delay.TotalSeconds, configuredIntervalSeconds))
    End Function

    Private Shared Function ClampDelaySeconds(seconds As Double, configuredIntervalSeconds As Integer) As Double
        ' A NaN or non-positive delay falls back to twice the interval.
        If Double.IsNaN(seconds) OrElse seconds <= 0 Then
            seconds = configuredIntervalSeconds * 2
        End If
        ' The result always lies in [interval, 900]; the interval is at most 60 here, so the range
        ' is never inverted.
        Return Math.Max(CDbl(configuredIntervalSeconds), Math.Min(seconds, MaxBackoffSeconds))
    End Function

    Private Shared Function TryGetServerSuggestedDelay(response As HttpWebResponse, ByRef delay As TimeSpan) As Boolean
        delay = TimeSpan.Zero
        If response Is Nothing Then Return False
        ' Retry-After is checked before any reset header.
        If TryGetRetryAfterDelay(response, delay) Then Return True
        Return TryGetRateLimitResetDelay(response, delay)
    End Function

    Private Shared Function TryGetRetryAfterDelay(response As HttpWebResponse, ByRef delay As TimeSpan) As Boolean
        delay = TimeSpan.Zero
        If response Is Nothing Then Return False
        Dim raw = response.GetResponseHeader("Retry-After")
        If String.IsNullOrEmpty(raw) Then Return False
        Return TryParseRetryAfterHeaderValue(raw, delay)
    End Function

    Private Shared Function TryGetRateLimitResetDelay(response As HttpWebResponse, ByRef delay As TimeSpan) As Boolean
        delay = TimeSpan.Zero
        If response Is Nothing Then Return False
        ' These names are tried in order, and the first value that parses wins.
        Dim names = New String() {"RateLimit-Reset", "X-RateLimit-Reset", "X-Rate-Limit-Reset"}
        For Each headerName In names
            Dim raw = response.GetResponseHeader(headerName)
            If String.IsNullOrEmpty(raw) Then Continue For
            If TryParseRateLimitResetHeaderValue(raw, delay) Then Return True
        Next
        Return False
    End Function

    Private Shared Function TryParseRetryAfterHeaderValue(raw As String, ByRef delay As TimeSpan) As Boolean
        delay = TimeSpan.Zero
        If String.IsNullOrWhiteSpace(raw) Then Return False
        raw = raw.Trim()

        Dim seconds As Integer
        ' A positive whole number is taken as delta-seconds. Otherwise the value is tried as an
        ' HTTP date, and a date already past is rejected.
        If Integer.TryParse(raw, NumberStyles.Integer, CultureInfo.InvariantCulture, seconds) AndAlso seconds > 0 Then
            delay = TimeSpan.FromSeconds(seconds)
            Return True
        End If

        Dim utc As DateTime
        If DateTime.TryParse(raw, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, utc) Then
            Dim until = utc - Date.UtcNow
            If until > TimeSpan.Zero Then
                delay = until
                Return True
            End If
        End If

        Return False
    End Function

    Private Shared Function TryParseRateLimitResetHeaderValue(raw As String, ByRef delay As TimeSpan) As Boolean
        delay = TimeSpan.Zero
        If String.IsNullOrWhiteSpace(raw) Then Return False
        raw = raw.Trim()

        Dim epochOrWindow As Long
        If Not Long.TryParse(raw, NumberStyles.Integer, CultureInfo.InvariantCulture, epochOrWindow) OrElse epochOrWindow <= 0 Then
            Return False
        End If

        ' Values above 1000000000 are read as Unix epoch seconds for an absolute reset moment.
        ' Smaller values are read as a relative window; for example, 30 means 30 s.
        If epochOrWindow > 1000000000 Then
            Dim unixEpoch = New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
            Dim resetUtc = unixEpoch.AddSeconds(epochOrWindow)
            Dim until = resetUtc - Date.UtcNow
            If until > TimeSpan.Zero Then
                delay = until
                Return True
            End If
            Return False
        End If

        delay = TimeSpan.FromSeconds(epochOrWindow)
        Return delay > TimeSpan.Zero
    End Function
End Class
