Imports Tracking

''' <summary>Anna (PIL01) chosen and her points and the crew's downloaded; Live drawing off.</summary>
Public MustInherit Class ChosenPilotTest
    Inherits PluginTest

    ''' <summary>
    ''' JSON fields appended to a point line: altitude, direction and a waypoint TP1 at 46.62, 7.85,
    ''' which is where the waypoint tests later centre the map and create the waypoint.
    ''' </summary>
    Protected Shared ReadOnly Fix As String = ", ""alt"": ""1200"", ""dir"": ""270"", ""wp"": ""TP1"", ""wlat"": ""46.62"", ""wlon"": ""7.85"""

    Friend Shared ReadOnly Property S As Global.Tracking.My.MySettings
        Get
            Return Global.Tracking.My.MySettings.Default
        End Get
    End Property

    Protected Sub New()
        ' The settings object is shared by every test, so Live is switched off again here and
        ' positions reach the map only when a test clicks Draw or turns Live on itself.
        S.Live = False
    End Sub

    Protected Sub TrackAnna(Optional before As Action = Nothing)
        WriteTeamList({"PIL01", "Anna"})
        ' Anna's two points are 3 and 2 minutes old, so the newer one at 46.612 becomes her
        ' current position; the crew point at 46.6 is what the crew dot and crew centring expect.
        StartServer({PointLine("PIL01", 3, 46.61, Fix & ", ""fwalt"": ""1500"", ""fwdir"": ""250"", ""fwspd"": ""12"""),
                     PointLine("PIL01", 2, 46.612, Fix & ", ""fwalt"": ""900"", ""fwdir"": ""200"", ""fwspd"": ""20"""),
                     PointLine("PC-CREW1", 2, 46.6, "")})
        OpenForm()
        ' The download started by opening the window must finish first, so that choosing Anna runs
        ' a fetch of its own rather than overlapping one already running.
        Pump(Function() Not Form.BackgroundGetData.IsBusy)
        If before IsNot Nothing Then before()
        ChoosePilot("Anna")
        ' The altitude panel shows "--" until the chosen pilot has data, so waiting for both a
        ' real value and an idle worker means her points and winds are fully loaded.
        Assert.True(Pump(Function() Form.ALT_data.Text <> "--" AndAlso Not Form.BackgroundGetData.IsBusy))
        ' Clears the map call log so each test asserts only on calls made by its own actions.
        MapLog.GetStringBuilder().Clear()
    End Sub

    ''' <summary>A later position of Anna's, fetched at once by pausing and resuming.</summary>
    Protected Sub NewPosition(lat As Double, Optional minutesAgo As Double = 1)
        ' A default of 1 minute makes this point newer than both setup points, so it becomes
        ' Anna's latest position.
        File.AppendAllLines(PointsFile, {PointLine("PIL01", minutesAgo, lat, Fix)})
        Form.PauseB.Checked = True : Form.PauseB.Checked = False
        Assert.True(Pump(Function() Not Form.BackgroundGetData.IsBusy))
    End Sub

    ''' <summary>
    ''' Returns a point file in AppData as lines; by default the file that holds the pilot dot.
    ''' </summary>
    Protected Function Pnt(Optional name As String = "ozilive.pnt") As String()
        Return File.ReadAllLines(AppData & name)
    End Function

End Class

Public Class MapTests
    Inherits ChosenPilotTest

    <Fact>
    Public Sub DrawButtonHandsDotTrackAndProjectedLineToTheMap()
        TrackAnna()
        NewPosition(46.615)
        Form.DrawBtn.PerformClick()
        ' The pilot dot is the last line of the file: latitude, longitude, 0, then the label,
        ' which holds the name here and is empty in Dot mode.
        Assert.Equal("46.615,7.95,0,Anna,,,,-777", Pnt().Last())
        Assert.True(File.Exists(AppData & "ProjectedTrackLine.plt"))
        Dim calls = MapCalls()
        ' Slot 2 takes the point file, track 43 the pilot's PLT file and track 44 the projected
        ' line; each is loaded before it is shown.
        For Each c In {"oziLoadPTfile 2 " & AppData & "ozilive.pnt", "oziLoadTrackFile 43 " & AppData & "PIL01.plt", "oziShowTrack 43", "oziLoadTrackFile 44 " & AppData & "ProjectedTrackLine.plt", "oziShowTrack 44"}
            Assert.Contains("map: " & c, calls)
        Next
    End Sub

    <Fact>
    Public Sub LiveDrawingDrawsANewPositionOnTheDrawTimer()
        ' A draw interval of 1 lets the draw timer fire well inside the 4-second wait below.
        S.Live = True : S.drawTime = 1
        TrackAnna()
        Assert.False(Form.DrawBtn.Visible)
        NewPosition(46.615)
        Assert.True(Pump(Function() Pnt().Last().StartsWith("46.615,7.95,0,Anna"), 4000))
        Assert.Contains("map: oziLoadPTfile 2 " & AppData & "ozilive.pnt", MapCalls())
    End Sub

    <Fact>
    Public Sub LiveButtonAndDrawIntervalTakeEffectAtOnce()
        TrackAnna()
        Form.settingsBtn.PerformClick()
        ' Live and the draw interval apply as soon as they change in the settings panel: Draw
        ' hides at once and the 1-second timer shows track 43 within 2.5 seconds.
        Form.LiveBtn.Checked = True
        Form.drawSec.Value = 1
        Assert.False(Form.DrawBtn.Visible)
        Assert.True(Pump(Function() MapCalls().Contains("map: oziShowTrack 43"), 2500))
        Form.LiveBtn.Checked = False
        Assert.True(Form.DrawBtn.Visible)
    End Sub

    <Fact>
    Public Sub DisplayModeCyclesDotNoneName()
        TrackAnna()
        Form.displayOptions_Btn.PerformClick()
        ' After setup the label is the name, so one click moves the display mode to Dot, the next
        ' to None and the third back to Name.
        Assert.Equal("Dot", S.trackDisplay)
        NewPosition(46.615)
        Form.DrawBtn.PerformClick()
        Assert.Equal("46.615,7.95,0,,,,,-777", Pnt().Last())
        MapLog.GetStringBuilder().Clear()
        Form.displayOptions_Btn.PerformClick()
        Assert.Equal("None", S.trackDisplay)
        Dim pntFile = AppData & "ozilive.pnt"
        ' Switching to None acts at once, with no Draw click: both tracks are hidden and the
        ' emptied point file is reloaded into slots 2 and 3, in exactly this order.
        Assert.Equal({"map: oziHideTrack 43", "map: oziHideTrack 44", "map: oziLoadPTfile 2 " & pntFile, "map: oziLoadPTfile 3 " & pntFile}, MapCalls())
        ' Five lines and no dot line: in the crew file the dot line follows the first five, at
        ' index 5.
        Assert.Equal(5, Pnt().Length)
        Form.displayOptions_Btn.PerformClick()
        Assert.Equal("Name", S.trackDisplay)
        ' Half a minute ago, so this point is newer than the 1-minute one added earlier.
        NewPosition(46.618, 0.5)
        MapLog.GetStringBuilder().Clear()
        Form.DrawBtn.PerformClick()
        Assert.Equal("46.618,7.95,0,Anna,,,,-777", Pnt().Last())
        Assert.Contains("map: oziLoadPTfile 2 " & pntFile, MapCalls())
    End Sub

    <Fact>
    Public Sub TrackAndProjectedLineTogglesAndLineWidth()
        TrackAnna()
        Form.showTrack_Btn.PerformClick()
        Form.trackProj_Btn.PerformClick()
        Form.DrawBtn.PerformClick()
        ' Both toggles are off after one click each, so Draw only hides tracks 43 and 44 and never
        ' loads or shows a track.
        Assert.False(S.trackShow Or S.projectTrk)
        Assert.Equal({"map: oziHideTrack 43", "map: oziHideTrack 44"}, MapCalls().Take(2))
        Assert.DoesNotContain(MapCalls(), Function(c) c.Contains("oziLoadTrackFile") Or c.Contains("oziShowTrack"))
        Form.showTrack_Btn.PerformClick()
        Form.trackProj_Btn.PerformClick()
        Form.DrawBtn.PerformClick()
        Assert.Contains("map: oziLoadTrackFile 43 " & AppData & "PIL01.plt", MapCalls())
        ' With both toggles back on, showing the projected line is the final call of a draw.
        Assert.Equal("map: oziShowTrack 44", MapCalls().Last())
        Form.settingsBtn.PerformClick()
        MapLog.GetStringBuilder().Clear()
        ' The log is cleared after opening settings, so the only calls left come from the two
        ' width changes: together they produce just a clear of track 44 and a width of 3.
        Form.ProjTrackLine.Value = 0
        Form.ProjTrackLine.Value = 3
        Assert.Equal({"map: oziClearTrack 44", "map: oziSetTrackWidth 44 3"}, MapCalls())
    End Sub

    Private Sub DrawCrew()
        ' These settings run after the first download but before Anna is chosen, so the crew dot
        ' is already on and sized 9 when she is first drawn.
        TrackAnna(Sub()
                      Form.settingsBtn.PerformClick()
                      Form.TrackCrew_Btn.Checked = True
                      Form.CrewDotSize.Value = 9
                      Form.closeSettings2_btn.PerformClick()
                  End Sub)
        NewPosition(46.615)
        Form.DrawBtn.PerformClick()
    End Sub

    <Fact>
    Public Sub CrewDotIsDrawnBesidePilotDotInCrewColourAndSizeAndCentredOn()
        DrawCrew()
        ' Pilot dots and crew dots come from separate files loaded into slots 2 and 3.
        Assert.Equal({"map: oziLoadPTfile 2 " & AppData & "ozilive.pnt", "map: oziLoadPTfile 3 " & AppData & "oziliveCrew.pnt"}, MapCalls().Where(Function(c) c.Contains("oziLoadPTfile")))
        Assert.Equal("46.615,7.95,0,Anna,,,,-777", Pnt().Last())
        Dim crew = Pnt("oziliveCrew.pnt")
        ' Index 4 of the crew file is its style line, where fields 1 and 2 hold the crew colour as
        ' RGB and the dot size.
        Assert.Equal({CStr(oziTarget.Maths.ColourToRGB(S.CrewColour)), "9"}, crew(4).Split(","c).Skip(1).Take(2))
        ' The crew dot at 46.6 carries no label.
        Assert.Equal("46.6,7.95,0,,,,,-777", crew(5))
        Form.Crew_Btn.PerformClick()
        ' The Crew button centres the map on the crew's position, not the pilot's.
        Assert.Equal("map: oziCenterMapAtPosition 46.6 7.95", MapCalls().Last())
    End Sub

    <Fact>
    Public Sub CrewDotIsRedrawnOnANewSizeAndClearedWhenOff()
        DrawCrew()
        Form.settingsBtn.PerformClick()
        Form.CrewDotSize.Value = 4
        ' A new dot size rewrites the crew file at once, without a Draw click.
        Assert.Equal("4", Pnt("oziliveCrew.pnt")(4).Split(","c)(2))
        Form.TrackCrew_Btn.Checked = False
        ' With crew tracking off, slot 3 is reloaded from the pilot file, which replaces the crew
        ' dots.
        Assert.Equal("map: oziLoadPTfile 3 " & AppData & "ozilive.pnt", MapCalls().Last())
    End Sub

    <Fact>
    Public Sub CentresOnPilotAndWaypointAndDrawsReplacesAndClearsTheWaypoint()
        TrackAnna()
        ' Draw waypoint is clicked twice so the test can check that a second draw replaces the
        ' first waypoint.
        For Each b In {Form.Center_Btn, Form.locateWPT_Btn, Form.drawWpt_Btn, Form.drawWpt_Btn, Form.clearWPT_Btn}
            b.PerformClick()
        Next
        Dim calls = MapCalls().Select(Function(c) c.Substring(5)).ToList()
        ' The first centre is on Anna's newest point, 46.612; the second is on the waypoint
        ' position carried in Fix.
        Assert.Equal({"oziCenterMapAtPosition 46.612 7.95", "oziCenterMapAtPosition 46.62 7.85"}, calls.Take(2))
        Dim created = calls.FindAll(Function(c) c.StartsWith("oziCreateWP Anna 46.62 7.85 "))
        Assert.Equal(2, created.Count)
        ' The delete of waypoint 1 must fall strictly between the two creates, so the second draw
        ' removes the first waypoint before making the new one.
        Assert.InRange(calls.IndexOf("oziDeleteWpByNumber 1"), calls.IndexOf(created(0)) + 1, calls.LastIndexOf(created(1)) - 1)
        ' Clearing deletes the waypoint by the pilot's name.
        Assert.Equal("oziDeleteWpByName Anna", calls.Last())
    End Sub

    <Fact>
    Public Sub TrackFilesAreKeptOnlyWhenGoodAndEditsPatchTheirHeader()
        Dim head = "OziExplorer Track Point File Version 2.0", pt = "46.6,7.95,0,3937"
        ' PIL02 lacks the track file header, and PIL03 below is made 7 hours old; PIL04 is current
        ' and valid.
        File.WriteAllLines(AppData & "PIL02.plt", {"Foreign", "", "", "", "0,2,255,Bea,0", "1", pt})
        File.WriteAllLines(AppData & "PIL03.plt", {head, "WGS 84", "", "", "0,2,255,Cleo,0", "1", pt})
        File.SetLastWriteTimeUtc(AppData & "PIL03.plt", DateTime.UtcNow.AddHours(-7))
        File.WriteAllLines(AppData & "PIL04.plt", {head, "WGS 84", "", "", "0,2,255,Dora,0", "1", pt})
        WriteTeamList({"PIL01", "Anna"}, {"PIL02", "Bea"}, {"PIL03", "Cleo"}, {"PIL04", "Dora"})
        StartServer({})
        OpenForm()
        For Each m In {"01Anna", "02Bea", "03Cleo"}
            ' PIL01 (missing), PIL02 (foreign header) and PIL03 (stale) are each rewritten as a
            ' header-only file under the pilot's name, with the third and fourth lines normalised.
            Assert.Equal({head, "WGS 84", "Altitude is in Feet", "Reserved 3", "0,2,255," & m.Substring(2) & ",0", "1"}, File.ReadAllLines(AppData & "PIL" & m.Remove(2) & ".plt"))
        Next
        ' Only the current, valid PIL04 keeps its point line.
        Assert.Equal(pt, File.ReadAllLines(AppData & "PIL04.plt").Last())
        Form.settingsBtn.PerformClick()
        Form.EditList_Btn.PerformClick()
        ' .NET raises CellClick with row -1 for a header click (Mono raises none): no colour dialog.
        Invoke(Form, "TrackedDGV_CellClick", Form.TrackedDGV, New DataGridViewCellEventArgs(9, -1))
        ' Row 3 is Dora, the fourth member of the team list.
        With Form.TrackedDGV.Rows(3)
            .Cells("width").Value = 4 : .Cells("colour").Value = Color.Blue.ToArgb : .Cells("pilot").Value = "Dana"
        End With
        Form.EditList_Btn.PerformClick()
        Dim dora = File.ReadAllLines(AppData & "PIL04.plt")
        ' Finishing the edit patches only the style line with the new width, RGB colour and name;
        ' the first line and the point line are kept.
        Assert.Equal("0,4," & oziTarget.Maths.ColourToRGB(Color.Blue.ToArgb) & ",Dana,0", dora(4))
        Assert.Equal({head, pt}, {dora(0), dora.Last()})
    End Sub

End Class
