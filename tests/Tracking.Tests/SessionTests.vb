Imports Tracking

Public Class SessionTests
    Inherits PluginTest

    Private Shared ReadOnly Settings As Global.Tracking.My.MySettings = Global.Tracking.My.MySettings.Default
    ''' <summary>
    ''' The error text that appears after a download tick runs, so tests use it to tell that a tick
    ''' happened.
    ''' </summary>
    Private Const NotRegistered As String = "Live Tracking not registered or expired"

    ''' <summary>A saved session (Anna (PIL01) last chosen, her point R 0 and its flight wind) restored, and a new point downloaded.</summary>
    Private Sub StartTracking()
        WriteTeamList({"PIL01", "Anna"})
        Dim saved As New DS1()
        ' Saved point R 0 is 10 minutes old at 46.4; its last three fields, 1500, 270 and 20,
        ' match the saved wind reading.
        saved.DT1.Rows.Add("PIL01", DateTime.UtcNow.AddMinutes(-10).ToString("o"), 0, "46.4", "7.95", "1000", "90", "30", "", "", "", "", "", "", "1500", "270", "20")
        saved.WriteXml(AppData & "TrackingDS.xml")
        Dim winds As New Windreading()
        winds.wR.Rows.Add(1500, 270, 20)
        winds.WriteXml(AppData & "TrackingWR.xml")
        File.WriteAllText(AppData & "LastPilot.xml", "<LastPilot PID=""PIL01"" Name=""Anna"" />")
        StartServer({PointLine("PIL01", 5, 46.5, ", ""alt"": ""1200""")})
        OpenForm()
        ' A new track file has six header lines, so seven lines mean the downloaded point was
        ' written.
        Assert.True(Pump(Function() File.ReadAllLines(AppData & "PIL01.plt").Length = 7))
        ' Starting up draws the restored pilot's dot.
        Assert.Contains("Anna", File.ReadAllText(AppData & "ozilive.pnt"))
    End Sub

    Private Function PanelOrder() As String()
        ' Names of the movable panels only: T_ panels other than the pilot and button rows.
        Return Form.MainFLP.Controls.Cast(Of Control)().Select(Function(c) c.Name).Where(Function(n) n.StartsWith("T_") AndAlso n <> "T_Pilots" AndAlso n <> "T_Buttons").ToArray()
    End Function

    Private Sub OpenDataGrid()
        Form.settingsBtn.PerformClick() : Form.ShowData_Btn.PerformClick() : Form.DGVShow_Btn.PerformClick()
    End Sub

    Private Function StoredR() As Integer()
        Dim stored As New DS1()
        stored.ReadXml(AppData & "TrackingDS.xml")
        ' R numbers in the saved data file, sorted so that comparisons do not depend on row order.
        Return stored.DT1.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("R"))).OrderBy(Function(r) r).ToArray()
    End Function

    <Fact>
    Public Sub DataPanelSavesLoadsAndClearsTheTrackingData()
        StartTracking()
        Dim xml = AppData & "saved.xml"
        With Form
            OpenDataGrid()
            Assert.True(.GroupBox2.Visible AndAlso .DGV_Panel.Visible)
            ' Two rows: the restored R 0 and the point downloaded at start.
            Assert.Equal(2, .tpDGV.Rows.Count)
            AnswerDialog(xml) : .SaveData_btn.PerformClick()
            Dim data As New DS1.DT1DataTable()
            data.ReadXml(xml)
            Assert.Equal(2, data.Rows.Count)
            data.Clear()
            ' One row a minute old and one nine hours old.
            data.Rows.Add("PIL01", DateTime.UtcNow.AddMinutes(-1).ToString("o"), 7, "46.6", "7.95", "2000")
            data.Rows.Add("PIL01", DateTime.UtcNow.AddHours(-9).ToString("o"), 8, "46.7", "7.95", "3000")
            data.WriteXml(xml)
            AnswerDialog(xml) : .LoadData_Btn.PerformClick()
            ' Loading replaces the data instead of merging it, drops the nine-hour row, and saves
            ' the result.
            Assert.Equal({7}, StoredR())
            Assert.Equal(1, .tpDGV.Rows.Count)
            ' The altitude panel shows the loaded 2000 converted by displayAltitude.
            Assert.Equal(Format(oziTarget.Main.displayAltitude(2000), "#"), .ALT_data.Text)
            .ClearData_Btn.PerformClick()
            Assert.Equal(0, .tpDGV.Rows.Count)
        End With
    End Sub

    <Fact>
    Public Sub ClearingTrackedDataEmptiesTablesTrackFileAndMap()
        StartTracking()
        Dim pnt = AppData & "ozilive.pnt"
        With Form
            OpenDataGrid()
            Assert.Equal(2, .tpDGV.Rows.Count)
            Assert.Equal(1, .TwindsDGV.Rows.Count)
            MapLog.GetStringBuilder().Clear()
            .ClearDataBtn1.PerformClick()
            Assert.Equal(0, .tpDGV.Rows.Count)
            Assert.Equal(0, .TwindsDGV.Rows.Count)
        End With
        ' Clearing truncates the track file back to its six header lines.
        Assert.Equal(6, File.ReadAllLines(AppData & "PIL01.plt").Length)
        Assert.DoesNotContain("Anna", File.ReadAllText(pnt))
        ' Both tracks are cleared and the point file, now without Anna, is reloaded into slots 1
        ' and 2.
        Assert.Equal({"map: oziClearTrack 43", "map: oziClearTrack 44", "map: oziLoadPTfile 1 " & pnt, "map: oziLoadPTfile 2 " & pnt}, MapCalls())
    End Sub

    <Fact>
    Public Sub IgnoreHoursDropsOlderRowsAndSavesTheData()
        Dim data As New DS1()
        data.DT1.Rows.Add("PIL01", DateTime.UtcNow.AddHours(-3).ToString("o"), 1)
        data.DT1.Rows.Add("PIL01", DateTime.UtcNow.AddHours(-1).ToString("o"), 2)
        data.WriteXml(AppData & "TrackingDS.xml")
        OpenForm()
        Form.settingsBtn.PerformClick()
        ' Changing the hours to ignore prunes the 3-hour row and saves the data at once.
        Form.IgnoreHrs.Value = 2
        Assert.Equal({2}, StoredR())
    End Sub

    <Fact>
    Public Sub PanelColourComesFromTheColourDialogAndResetRestoresIt()
        OpenForm()
        With Form
            .settingsBtn.PerformClick()
            .EditCB.Checked = True
            ' In edit mode, clicking a panel opens the colour dialog; AnswerDialog is called
            ' before the click, with no path here.
            AnswerDialog() : Invoke(.ALT_data, "OnClick", EventArgs.Empty)
            Assert.NotEqual(Color.SandyBrown.ToArgb(), Settings.c1.ToArgb())
            Assert.Equal(.ALT_data.BackColor.ToArgb(), Settings.c1.ToArgb())
            ' The text colour follows as the contrast of the chosen background.
            Assert.Equal(OTGeo.Geo.GetContrastingColor(Settings.c1).ToArgb(), Settings.c1f.ToArgb())
            .Reset_Btn.PerformClick()
            ' Reset brings back SandyBrown and its contrasting text colour.
            Assert.Equal(Color.SandyBrown.ToArgb(), .ALT_data.BackColor.ToArgb())
            Assert.Equal(OTGeo.Geo.GetContrastingColor(Color.SandyBrown).ToArgb(), .ALT_data.ForeColor.ToArgb())
        End With
    End Sub

    <Fact>
    Public Sub PanelOrderIsRestoredSavedAndReset()
        ' The saved order puts T_Spd ahead of T_Alt and T_Hdg.
        Settings.FormOrder.AddRange({"T_Pilots", "ErrorMsg", "T_Spd", "T_Alt", "T_Hdg", "T_WpName", "T_WpBrg", "T_WpDtg", "T_WpETE", "T_Buttons"})
        OpenForm()
        Dim moved = {"T_Spd", "T_Alt", "T_Hdg", "T_WpName", "T_WpBrg", "T_WpDtg", "T_WpETE"}
        Assert.Equal(moved, PanelOrder())
        Settings.FormOrder.Clear()
        With Form
            .settingsBtn.PerformClick()
            ' Turning move mode off saves the current panel order to FormOrder.
            .moveCB.Checked = True : .moveCB.Checked = False
            Assert.Equal(moved, Settings.FormOrder.Cast(Of String)().Where(Function(n) moved.Contains(n)))
            .Reset_Btn.PerformClick()
            ' Reset puts back the default order, Alt, Hdg, Spd, with T_Alt after T_Pilots and
            ' ErrorMsg at index 2.
            Assert.Equal({"T_Alt", "T_Hdg", "T_Spd", "T_WpName", "T_WpBrg", "T_WpDtg", "T_WpETE"}, PanelOrder())
            Assert.Equal(2, .MainFLP.Controls.GetChildIndex(.T_Alt))
        End With
    End Sub

    <Fact>
    Public Sub HidingPausesDownloadsAndShowingResumesThem()
        StartTracking()
        ' Counts GET lines in the log, one for each request the server received.
        Dim requests = Function() MapLog.ToString().Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.StartsWith("GET "))
        ' A download tick ends in the stand-in's registration refusal, shown in ErrorMsg.
        Form.dLoad.Value = 1
        Form.HideBtn.PerformClick()
        Dim before = requests()
        ' The condition is always false, so this simply waits 2.5 seconds while events keep
        ' running.
        Pump(Function() False, 2500)
        Assert.Equal(before, requests())
        ' No download tick ran while the window was hidden.
        Assert.NotEqual(NotRegistered, Form.ErrorMsg.Text)
        Form.Show()
        Assert.True(Pump(Function() requests() > before))
        Assert.True(Pump(Function() Form.ErrorMsg.Text = NotRegistered, 3000))
    End Sub

    <Fact>
    Public Sub ClosingSavesEverythingAndClearsTheMap()
        StartTracking()
        For Each name In {"TeamList", "TrackingDS", "TrackingWR", "LastPilot"}
            ' The saved files are deleted so the checks below see only what closing writes.
            File.Delete(AppData & name & ".xml")
        Next
        MapLog.GetStringBuilder().Clear()
        Form.Close()
        Assert.Contains("PIL01", File.ReadAllText(AppData & "TeamList.xml"))
        ' Both the restored point R 0 and the downloaded point R 1 are saved.
        Assert.Equal({0, 1}, StoredR())
        Assert.Contains("<Alt>1500</Alt>", File.ReadAllText(AppData & "TrackingWR.xml"))
        Assert.Equal("Anna", New TrackingPersistence(AppData).LoadLastPilot().Name)
        Dim pnt = AppData & "ozilive.pnt"
        Assert.DoesNotContain("Anna", File.ReadAllText(pnt))
        ' Closing hides tracks 43 and 44 rather than clearing them, then reloads the point file,
        ' now without Anna, into slots 1 and 2.
        Assert.Equal({"map: oziHideTrack 43", "map: oziHideTrack 44", "map: oziLoadPTfile 1 " & pnt, "map: oziLoadPTfile 2 " & pnt}, MapCalls())
    End Sub

End Class
