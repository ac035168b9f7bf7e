' Command line for the stand-in tracking server (see PointServer.vb): the server that the
' Tracking plug-in polls for its members' points, run locally from a points file.
'
'   mono TrackServer.exe --port 8765 --points stubs/TrackServer/sample-points.jsonl [--per-minute N]
'
' It runs until Ctrl+C.

Module Program

    Private Const Usage As String =
        "Usage: TrackServer --port PORT --points FILE [--per-minute N]" & vbLf &
        "  --port PORT       port on 127.0.0.1 to listen on" & vbLf &
        "  --points FILE     points file: one JSON object a line, re-read for each request" & vbLf &
        "  --per-minute N    answer requests past N a minute with 429 and Retry-After (default: no limit)"

    Function Main(args As String()) As Integer
        Dim port As Integer = 0
        Dim pointsFile As String = Nothing
        Dim perMinute As Integer = 0

        Dim i As Integer = 0
        Do While i < args.Length
            Dim name As String = args(i)
            If name = "--help" OrElse name = "-h" Then
                Console.WriteLine(Usage)
                Return 0
            End If
            If i + 1 >= args.Length Then Return Fail("Missing value after " & name)
            Dim value As String = args(i + 1)
            Select Case name
                Case "--port"
                    If Not Integer.TryParse(value, NumberStyles.None, CultureInfo.InvariantCulture, port) OrElse port < 1 OrElse port > 65535 Then
                        Return Fail("--port must be a number 1..65535")
                    End If
                Case "--points"
                    pointsFile = value
                Case "--per-minute"
                    If Not Integer.TryParse(value, NumberStyles.None, CultureInfo.InvariantCulture, perMinute) Then
                        Return Fail("--per-minute must be a whole number (0 = no limit)")
                    End If
                Case Else
                    Return Fail("Unknown option " & name)
            End Select
            i += 2
        Loop

        If port = 0 Then Return Fail("--port is needed")
        If String.IsNullOrEmpty(pointsFile) Then Return Fail("--points is needed")
        If Not File.Exists(pointsFile) Then Return Fail("Points file not found: " & pointsFile)

        Dim server As New PointServer(port, pointsFile, perMinute)
        Try
            server.Start()
        Catch ex As Exception
            Return Fail("Cannot listen on 127.0.0.1:" & port & ": " & ex.Message, False)
        End Try

        Dim stopRequested As New ManualResetEvent(False)
        AddHandler Console.CancelKeyPress,
            Sub(sender, e)
                e.Cancel = True
                stopRequested.Set()
            End Sub

        Console.WriteLine("Serving {0}trackpoints from {1}{2}; Ctrl+C stops.",
                          server.BaseUrl, Path.GetFullPath(pointsFile),
                          If(perMinute > 0, ", at most " & perMinute & " requests a minute", ""))
        stopRequested.WaitOne()
        server.Stop()
        Console.WriteLine("Stopped.")
        Return 0
    End Function

    Private Function Fail(message As String, Optional showUsage As Boolean = True) As Integer
        Console.Error.WriteLine(message)
        If showUsage Then Console.Error.WriteLine(Usage)
        Return 2
    End Function

End Module
