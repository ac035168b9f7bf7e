' Stand-in for the tracking server that the Tracking plug-in polls (by default
' https://trackserver.example/otm/api/v1/). It answers the plug-in's poll,
' GET <base>trackpoints?p1=<poll ID>&...&pN=<poll ID>, from a local points file, so the
' plug-in can be run and tested without the real server. Only what the plug-in calls is served.
'
' The points file holds one JSON object a line, each one point of one member, with the field
' names of the plug-in's ResultData (Pilot, TimeStampUTC, lat, lon, alt, spd, dir, wp, wlat,
' wlon, wdtg, wbrg, wete, fwalt, fwdir, fwspd). Blank lines are skipped. The file is read again
' for every request, so a line appended while the server runs is a new position arriving.

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Serves the trackpoints poll on http://127.0.0.1:PORT/otm/api/v1/ from a points file.
''' </summary>
Public Class PointServer
    Implements IDisposable

    Public Const ApiPath As String = "/otm/api/v1/"
    Private Const TrackpointsPath As String = ApiPath & "trackpoints"
    Private Shared ReadOnly RateWindow As TimeSpan = TimeSpan.FromMinutes(1)

    Private ReadOnly _port As Integer
    Private ReadOnly _pointsFile As String
    Private ReadOnly _perMinute As Integer
    ' Times of the requests accepted in the last minute, oldest first.
    Private ReadOnly _recentRequests As New Queue(Of DateTime)
    Private _listener As HttpListener
    Private _loop As Thread

    ''' <param name="port">TCP port on 127.0.0.1 (1..65535).</param>
    ''' <param name="pointsFile">The points file; a relative path is taken from the current folder now.</param>
    ''' <param name="perMinute">Requests allowed in any one minute; 0 means no limit.</param>
    Public Sub New(port As Integer, pointsFile As String, perMinute As Integer)
        If port < 1 OrElse port > 65535 Then Throw New ArgumentOutOfRangeException(NameOf(port), "The port must be 1..65535.")
        If String.IsNullOrWhiteSpace(pointsFile) Then Throw New ArgumentException("A points file is needed.", NameOf(pointsFile))
        If perMinute < 0 Then Throw New ArgumentOutOfRangeException(NameOf(perMinute), "Requests a minute must be 0 (no limit) or more.")
        _port = port
        _pointsFile = Path.GetFullPath(pointsFile)
        _perMinute = perMinute
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return _port
        End Get
    End Property

    ''' <summary>The base URL to give the plug-in, e.g. http://127.0.0.1:8765/otm/api/v1/.</summary>
    Public ReadOnly Property BaseUrl As String
        Get
            Return "http://127.0.0.1:" & _port.ToString(CultureInfo.InvariantCulture) & ApiPath
        End Get
    End Property

    ''' <summary>Starts listening; requests are answered on a background thread until Stop.</summary>
    Public Sub Start()
        If _listener IsNot Nothing Then Throw New InvalidOperationException("The server is already started.")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & _port.ToString(CultureInfo.InvariantCulture) & "/")
        listener.Start()
        _listener = listener
        _loop = New Thread(Sub() Serve(listener)) With {.IsBackground = True, .Name = "TrackServer"}
        _loop.Start()
    End Sub

    ''' <summary>Stops listening and waits for the request thread to end. Stopping twice does nothing.</summary>
    Public Sub [Stop]()
        Dim listener As HttpListener = _listener
        If listener Is Nothing Then Exit Sub
        _listener = Nothing
        listener.Close()
        If _loop IsNot Nothing Then
            _loop.Join(5000)
            _loop = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

    Private Sub Serve(listener As HttpListener)
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                ' Close makes GetContext throw; that ends the loop.
                Exit Do
            End Try
            Handle(context)
        Loop
    End Sub

    Private Sub Handle(context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim response As HttpListenerResponse = context.Response
        Dim status As Integer
        Dim pointCount As Integer = 0
        Dim failure As String = ""

        Try
            Dim retryAfter As Integer = TakeRequestSlot(DateTime.UtcNow)
            If retryAfter > 0 Then
                response.AddHeader("Retry-After", retryAfter.ToString(CultureInfo.InvariantCulture))
                status = Reply(response, 429, ErrorBody("Too many requests; retry after " & retryAfter & " s."))

            ElseIf Not String.Equals(request.Url.AbsolutePath, TrackpointsPath, StringComparison.Ordinal) Then
                status = Reply(response, 404, ErrorBody("Not found."))

            ElseIf Not String.Equals(request.HttpMethod, "GET", StringComparison.Ordinal) Then
                response.AddHeader("Allow", "GET")
                status = Reply(response, 405, ErrorBody("Only GET is served."))

            Else
                Dim ids As HashSet(Of String) = RequestedIds(request)
                If ids.Count = 0 Then
                    status = Reply(response, 400, ErrorBody("No poll IDs: give p1=<ID>&p2=<ID>..."))
                Else
                    Dim points As JArray = ReadPoints(ids)
                    pointCount = points.Count
                    status = Reply(response, 200, points.ToString(Formatting.None))
                End If
            End If

        Catch ex As Exception
            status = 500
            pointCount = 0
            failure = " (" & ex.GetType().Name & ": " & ex.Message & ")"
            Try
                Reply(response, 500, ErrorBody(ex.Message))
            Catch
                ' The client may have gone; nothing more to do.
            End Try
        End Try

        Console.WriteLine("{0} {1} {2} {3} points{4}", request.HttpMethod, request.RawUrl, status, pointCount, failure)
    End Sub

    ''' <summary>
    ''' Counts the request against the sliding one-minute window. Returns 0 when it is allowed,
    ''' otherwise the whole seconds until the oldest request in the window leaves it.
    ''' Refused requests are not counted.
    ''' </summary>
    Private Function TakeRequestSlot(utcNow As DateTime) As Integer
        If _perMinute = 0 Then Return 0
        Do While _recentRequests.Count > 0 AndAlso utcNow - _recentRequests.Peek() >= RateWindow
            _recentRequests.Dequeue()
        Loop
        If _recentRequests.Count < _perMinute Then
            _recentRequests.Enqueue(utcNow)
            Return 0
        End If
        Dim wait As TimeSpan = _recentRequests.Peek() + RateWindow - utcNow
        Return Math.Max(1, CInt(Math.Ceiling(wait.TotalSeconds)))
    End Function

    ''' <summary>The values of the p1..pN parameters, without empty ones, compared without case.</summary>
    Private Shared Function RequestedIds(request As HttpListenerRequest) As HashSet(Of String)
        Dim ids As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim query = request.QueryString
        For Each key As String In query.AllKeys
            If Not IsPollKey(key) Then Continue For
            Dim values As String() = query.GetValues(key)
            If values Is Nothing Then Continue For
            For Each value As String In values
                If Not String.IsNullOrEmpty(value) Then ids.Add(value)
            Next
        Next
        Return ids
    End Function

    ' p followed by digits: p1, p2, ... p12.
    Private Shared Function IsPollKey(key As String) As Boolean
        If key Is Nothing OrElse key.Length < 2 OrElse key(0) <> "p"c Then Return False
        For i As Integer = 1 To key.Length - 1
            If Not Char.IsDigit(key(i)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads the points file and returns, in file order, the points whose Pilot is one of the
    ''' IDs, each with "id" set to its 1-based line number. Lines that are not a JSON object
    ''' (for example a line still being written) are skipped with a note on the console.
    ''' </summary>
    Private Function ReadPoints(ids As HashSet(Of String)) As JArray
        Dim points As New JArray()
        ' Shared read, so a writer appending to the file is not in the way.
        Using stream As New FileStream(_pointsFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
            Using reader As New StreamReader(stream, Encoding.UTF8, True)
                Dim lineNumber As Integer = 0
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    lineNumber += 1
                    If String.IsNullOrWhiteSpace(line) Then Continue Do

                    Dim point As JObject = ParsePoint(line)
                    If point Is Nothing Then
                        Console.WriteLine("  skipped line {0} of {1}: not a JSON object", lineNumber, Path.GetFileName(_pointsFile))
                        Continue Do
                    End If

                    Dim pilot As JToken = point("Pilot")
                    If pilot Is Nothing OrElse pilot.Type <> JTokenType.String Then Continue Do
                    If Not ids.Contains(CStr(pilot)) Then Continue Do

                    ' "id" goes first, then the line's own fields as written.
                    Dim reply As New JObject(New JProperty("id", lineNumber))
                    For Each field As JProperty In point.Properties()
                        If field.Name <> "id" Then reply.Add(field.Name, field.Value)
                    Next
                    points.Add(reply)
                Loop
            End Using
        End Using
        Return points
    End Function

    ' Values are kept as written: no date or number reinterpretation.
    Private Shared Function ParsePoint(line As String) As JObject
        Try
            Using reader As New JsonTextReader(New StringReader(line))
                reader.DateParseHandling = DateParseHandling.None
                reader.FloatParseHandling = FloatParseHandling.Decimal
                Dim token As JToken = JToken.ReadFrom(reader)
                If reader.Read() Then Return Nothing
                Return TryCast(token, JObject)
            End Using
        Catch ex As JsonException
            Return Nothing
        End Try
    End Function

    Private Shared Function ErrorBody(message As String) As String
        Return New JObject(New JProperty("error", message)).ToString(Formatting.None)
    End Function

    Private Shared Function Reply(response As HttpListenerResponse, status As Integer, json As String) As Integer
        Dim body As Byte() = New UTF8Encoding(False).GetBytes(json)
        response.StatusCode = status
        response.ContentType = "application/json; charset=utf-8"
        response.ContentLength64 = body.Length
        response.OutputStream.Write(body, 0, body.Length)
        response.Close()
        Return status
    End Function

End Class
