Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Tracking

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the plug-in as the host does: a fresh host data folder, the form shown and driven through
''' its controls, the server setting pointed at a stand-in server on 127.0.0.1, and the map
''' stand-in's console lines captured.
''' </summary>
Public MustInherit Class PluginTest
    Implements IDisposable

    Protected ReadOnly AppData As String
    Protected ReadOnly MapLog As New StringWriter()
    Protected Server As TrackServer.PointServer
    Protected PointsFile As String
    Protected Form As TrackingFrm
    Private ReadOnly consoleOut As TextWriter = Console.Out

    Protected Sub New()
        AppData = Path.Combine(Path.GetTempPath(), "tracking-tests", Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(AppData)
        oziTarget.Main.appData = AppData
        oziTarget.Main.OTL_Id = "CREW1"
        ResetSettings()
        Console.SetOut(MapLog)
    End Sub

    ''' <summary>Every user setting back to its default (Mono's Reset keeps the saved values).</summary>
    Protected Shared Sub ResetSettings()
        Dim settings = Global.Tracking.My.MySettings.Default
        For Each setting As System.Configuration.SettingsProperty In settings.Properties
            If setting.PropertyType Is GetType(System.Collections.Specialized.StringCollection) Then
                settings(setting.Name) = New System.Collections.Specialized.StringCollection()
            ElseIf setting.Attributes.ContainsKey(GetType(System.Configuration.UserScopedSettingAttribute)) Then
                settings(setting.Name) = ComponentModel.TypeDescriptor.GetConverter(setting.PropertyType).ConvertFromInvariantString(CStr(setting.DefaultValue))
            End If
        Next
    End Sub

    ''' <summary>Team members as TeamList.xml holds them: PID, name, retrieve, button.</summary>
    Protected Sub WriteTeamList(ParamArray members As Object()())
        Dim team As New DS1.teamDTDataTable()
        For Each m In members
            Dim row As DataRow = team.Rows.Add()
            row("PID") = m(0) : row("pilot") = m(1) : row("retrieve") = True : row("button") = True
            If m.Length > 2 Then row("PC") = m(2)
        Next
        team.WriteXml(AppData & "TeamList.xml")
    End Sub

    ''' <summary>A point line of the stand-in server's points file, minutes before now.</summary>
    Protected Shared Function PointLine(pilot As String, minutesAgo As Double, lat As Double, extra As String) As String
        Dim ts = DateTime.UtcNow.AddMinutes(-minutesAgo).ToString("yyyy-MM-ddTHH:mm:ssZ", Globalization.CultureInfo.InvariantCulture)
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{{""Pilot"": ""{0}"", ""TimeStampUTC"": ""{1}"", ""lat"": ""{2}"", ""lon"": ""7.95""{3}}}", pilot, ts, lat, extra)
    End Function

    Protected Sub StartServer(points As IEnumerable(Of String), Optional perMinute As Integer = 0)
        PointsFile = AppData & "points.jsonl"
        File.WriteAllLines(PointsFile, points)
        Server = New TrackServer.PointServer(FreePort(), PointsFile, perMinute)
        Server.Start()
        Global.Tracking.My.MySettings.Default("TrackingServer") = Server.BaseUrl
    End Sub

    Protected Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>Answers the next modal dialog from a timer: the file name, or the first base colour, then OK.</summary>
    Protected Shared Sub AnswerDialog(Optional fileName As String = Nothing)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick,
            Sub()
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                If dialog Is Nothing Then Return
                t.Dispose()
                Dim all = Descendants(dialog)
                If fileName Is Nothing Then
                    Invoke(all.First(Function(c) c.GetType().Name = "SmallColorControl"), "OnClick", EventArgs.Empty)
                Else
                    all.First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                End If
                all.OfType(Of Button)().First(Function(b) {"OK", "Save", "Open"}.Contains(b.Text)).PerformClick()
            End Sub
        t.Start()
    End Sub

    Protected Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    Protected Function OpenForm() As TrackingFrm
        Form = New TrackingFrm()
        Form.Show()
        Pump(Function() False, 200)
        Return Form
    End Function

    ''' <summary>Lets the form's messages, timers and worker completions run until done or timed out.</summary>
    Protected Shared Function Pump(done As Func(Of Boolean), Optional timeoutMs As Integer = 8000) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If done() Then Return True
            Thread.Sleep(20)
        Loop While watch.ElapsedMilliseconds < timeoutMs
        Return done()
    End Function

    ''' <summary>Clicks the pilot's button in the pilot list, as a user chooses a pilot.</summary>
    Protected Sub ChoosePilot(name As String)
        For Each row As DataGridViewRow In Form.btnDGV.Rows
            If CStr(row.Cells("pilot").Value) = name Then
                Form.btnDGV.CurrentCell = row.Cells("pilot")
                Invoke(Form.btnDGV, "OnCellClick", New DataGridViewCellEventArgs(row.Cells("pilot").ColumnIndex, row.Index))
                Return
            End If
        Next
        Throw New InvalidOperationException("no pilot button " & name)
    End Sub

    ''' <summary>Raises a control's protected event method, as a user's action on it does.</summary>
    Protected Shared Sub Invoke(target As Object, method As String, ParamArray args As Object())
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, args.Select(Function(a) a.GetType()).ToArray(), Nothing).Invoke(target, args)
    End Sub

    Protected Function MapCalls() As String()
        Return MapLog.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("map: ")).ToArray()
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.Close()
        If Server IsNot Nothing Then Server.Stop()
        Console.SetOut(consoleOut)
        Application.DoEvents()
    End Sub

End Class
