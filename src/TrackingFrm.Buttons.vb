' Event handlers on the tracking form that link its buttons, grids and numeric controls to saved
' settings, XML files for the pilot and tracking tables, the winds window and the map program
' reached through oziTarget.OziDotNet. Most map calls are guarded by oziTarget.Main.OEfound.
' Point-file text is built up in the shared Lplotstr string: one header builder resets it,
' PointLine or LocalPlotLine append to it, and the result is written to disk. The raw request and
' response panel redraws from the last tracking download fields, and it pauses while the mouse is
' over its text box. Several handlers return early while the loading flag is set, so that binding
' events raised during start-up do not save or redraw.
Imports System.IO
Imports System.Globalization
Imports System.Text

Partial Public Class TrackingFrm
    Inherits System.Windows.Forms.Form

    Private Sub ProjTrackLine_ValueChanged(sender As System.Object, e As System.EventArgs) Handles ProjTrackLine.ValueChanged
        ' A width of zero clears track trk2; any other value is passed on as that track's line
        ' width.
        If sender.value = 0 Then
            oziTarget.OziDotNet.oziClearTrack(trk2)
        Else
            oziTarget.OziDotNet.oziSetTrackWidth(trk2, sender.value)
        End If
    End Sub
    Private Sub DLoad_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dLoad.ValueChanged
        ' Converts seconds to milliseconds, so 5 becomes 5000. The control must not reach zero,
        ' because Timer.Interval rejects values below 1.
        Me.TimerDownload.Interval = sender.value * 1000
    End Sub

    Private Sub TrackedDGV_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles TrackedDGV.CellClick
        ' Only columns 9, 10 and 11 hold colours; clicks on any other cell, or on a header, are
        ' ignored here.
        If e.RowIndex >= 0 AndAlso (e.ColumnIndex = 9 Or e.ColumnIndex = 10 Or e.ColumnIndex = 11) Then
            ' Setting the selection colour equal to the cell's own colour keeps a clicked swatch
            ' showing its real colour rather than the grid's highlight.
            TrackedDGV.Item(e.ColumnIndex, e.RowIndex).Style.SelectionBackColor = TrackedDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor
            Dim colorD As New ColorDialog With {.Color = TrackedDGV.Item(e.ColumnIndex, e.RowIndex).Style.BackColor}
            If colorD.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The colour is stored as a signed ARGB integer in the cell value. The cell's
                ' BackColor is not set here, so the grid's formatting has to turn that value into
                ' the swatch.
                Me.TrackedDGV.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = colorD.Color.ToArgb
                Me.TrackedDGV.ClearSelection()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Converts seconds to milliseconds for the draw timer, in the same way as the download timer.
    ''' </summary>
    Private Sub DrawSec_ValueChanged(sender As System.Object, e As System.EventArgs) Handles drawSec.ValueChanged
        Me.TimerDraw.Interval = sender.value * 1000
        ' The settings binding writes the new value only after this handler, and ApplyDrawMode
        ' reads it.
        If Not loading Then My.Settings.drawTime = drawSec.Value
        ' Runs on every change, including while loading, so the draw mode matches the control from
        ' start-up.
        ApplyDrawMode()
    End Sub

    Private Sub SaveData_btn_Click(sender As System.Object, e As System.EventArgs) Handles SaveData_btn.Click
        Dim fd As New SaveFileDialog
        fd.InitialDirectory = "C:\oziTarget"
        fd.Title = "Save the pilot list"
        fd.Filter = "XML Files|*.xml"
        fd.AddExtension = True
        ' Any result other than Cancel is treated as approval.
        If fd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            ' Writes the rows of DT1 to the chosen file.
            Me.DS1.DT1.WriteXml(fd.FileName)

        End If
    End Sub

    Private Sub LoadData_Btn_Click(sender As System.Object, e As System.EventArgs) Handles LoadData_Btn.Click
        Dim fd As New OpenFileDialog
        fd.InitialDirectory = "C:\oziTarget"
        fd.Title = "Load the pilot list"
        fd.Filter = "XML Files|*.xml"
        If fd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            ' The file is parsed into a separate table first, so a file that fails to load leaves
            ' the current tracking data untouched.
            Dim tmpData As New DS1.DT1DataTable()
            If TrackingPersistence.TryLoadDataTableXml(tmpData, fd.FileName, "Tracking data load") Then
                ' Clear then Merge replaces the contents of DT1 instead of appending to it.
                Me.DS1.DT1.Clear()
                Me.DS1.DT1.Merge(tmpData)
                ' When CleanupStaleData reports that rows were removed, lastcount is reset to 0.
                If CleanupStaleData() Then
                    lastcount = 0
                End If
                ' The merged and pruned data is saved straight away, so the next start sees the
                ' loaded file.
                persistence.SaveTrackingDataSets(Me.DS1, Windreading1)
                ' The saved pilot is selected again only if its identity can still be resolved
                ' against the new data.
                If ResolveSavedPilotIdentity() Then
                    SelectPilot(False)
                End If
            End If
        End If

    End Sub


    Private Sub ClearData_Btn_Click(sender As System.Object, e As System.EventArgs) Handles ClearData_Btn.Click
        Me.DS1.DT1.Clear()
    End Sub

    Private Sub Btn_Export_Pilots_Click(sender As System.Object, e As System.EventArgs) Handles Export_Btn.Click
        Dim fd As New SaveFileDialog
        fd.InitialDirectory = "C:\oziTarget"
        fd.Title = "Save the pilot list"
        fd.Filter = "XML Files|*.xml"
        fd.AddExtension = True
        If fd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Plist.WriteXml(fd.FileName)
        End If
    End Sub

    Private Sub Btn_Import_Pilots_Click(sender As System.Object, e As System.EventArgs) Handles Import_Btn.Click
        Dim fd As New OpenFileDialog
        fd.InitialDirectory = "C:\oziTarget"
        fd.Title = "Load the pilot list"
        fd.Filter = "XML Files|*.xml"
        If fd.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            ' Loads into a temporary table, so a failed import returns with Plist unchanged.
            Dim tmpTeam As New DS1.teamDTDataTable()
            If Not TrackingPersistence.TryLoadDataTableXml(tmpTeam, fd.FileName, "Pilot list import") Then
                Exit Sub
            End If

            Plist.Clear()
            ' preserveChanges False lets the imported values win. MissingSchemaAction.Add adds any
            ' columns that exist in the file but not in Plist.
            Plist.Merge(tmpTeam, False, MissingSchemaAction.Add)
            ' An empty file still leaves one blank row, so the pilot grid always has a row to
            ' edit.
            If Plist.Rows.Count = 0 Then
                Plist.Rows.Add()
            End If
            persistence.CompactTeamListForDisplay(Plist)
        End If
        ' These two lines run even when the dialog is cancelled, but not after a failed load,
        ' which exits above.
        SetPilotListHeight()
        btnDGV.Visible = True
    End Sub

    'Settings Tab
    Private Sub Btn_BearingLineColour_Click(sender As System.Object, e As System.EventArgs) Handles projectedTrackColour_btn.Click, crewColour_Btn.Click
        ' One handler serves both colour buttons, and sender is late-bound.
        Dim colorD As New ColorDialog With {.Color = sender.BackColor}
        If colorD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Setting back and fore colours to the same value hides the button text, so the button
            ' shows as a plain swatch. The flat hover and press colours match it so the swatch
            ' does not flicker.
            sender.BackColor = colorD.Color
            sender.ForeColor = colorD.Color
            sender.FlatAppearance.MouseDownBackColor = colorD.Color
            sender.FlatAppearance.MouseOverBackColor = colorD.Color
            If sender Is projectedTrackColour_btn Then
                My.Settings.BrgColour = colorD.Color.ToArgb
                ' The ARGB value goes through ColourToRGB before it is passed to the map track
                ' colour.
                oziTarget.OziDotNet.oziSetTrackColor(trk2, oziTarget.Maths.ColourToRGB(colorD.Color.ToArgb))
            End If
            If sender Is crewColour_Btn Then
                My.Settings.CrewColour = colorD.Color.ToArgb
                ' The crew's drawnlist entry is reset to -1 before the crew dot is reprocessed and
                ' redrawn with the new colour.
                If drawnlist.ContainsKey(CrewID) Then drawnlist(CrewID) = -1
                ProcessCrewDot()
                DrawCrew()
            End If
            ' One Save covers whichever of the two settings was changed.
            My.Settings.Save()
        End If
    End Sub
    Private Sub DGVShow_Btn_Click(sender As System.Object, e As System.EventArgs) Handles DGVShow_Btn.Click
        If DGV_Panel.Visible = False Then
            DGV_Panel.Visible = True
        Else
            DGV_Panel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Toggles the winds window. On opening, it sorts by altitude, highest first.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)

        If WindsOpen() Then
            CloseWindsWindow()
        Else
            OpenWindsWindow()
            Me.TeamWindsBS.Sort = "Alt DESC"
        End If
    End Sub


    ''' <summary>
    ''' Fixes column order for display only. Altitude is always first, and the column-order setting
    ''' decides whether speed or direction comes second. An empty grid is left alone.
    ''' </summary>
    Private Sub DressTWindsDGV()
        If WindsOpen() Then
            With TwindsDGV
                If .Rows.Count = 0 Then Exit Sub
                .ClearSelection()
                If oziTarget.Main._windColumnorder = "ALT-SPD-DIR" Then
                    .Columns("D_alt").DisplayIndex = 0
                    .Columns("D_spd").DisplayIndex = 1
                    .Columns("D_dir").DisplayIndex = 2
                Else
                    .Columns("D_alt").DisplayIndex = 0
                    .Columns("D_dir").DisplayIndex = 1
                    .Columns("D_spd").DisplayIndex = 2
                End If
                .RowTemplate.Height = 22
            End With
        End If
    End Sub

    'Function for creating a local points file for an islated pilot line.
    'This means that for each pilot an individual line can be drawn for individuals.
    Public Sub PointLine(ByVal name As String, ByVal lat As Double, ByVal lon As Double, ByVal style As String)
        ' Converting to Decimal prints the value in plain positional form (a Double such as
        ' 0.00001 would print as 1E-05). Invariant culture forces a dot separator, so the comma
        ' stays the field delimiter.
        Dim nn As Decimal = lat
        Dim ee As Decimal = lon
        Dim ns As String = nn.ToString(CultureInfo.InvariantCulture)
        Dim ew As String = ee.ToString(CultureInfo.InvariantCulture)
        ' Dot style leaves the name field empty. Any other style puts the name in the fourth
        ' field.
        If style = "Dot" Then
            Lplotstr = Lplotstr & Environment.NewLine & ns & "," & ew & ",0,,,,,-777"
        Else
            Lplotstr = Lplotstr & Environment.NewLine & ns & "," & ew & ",0," & name & ",,,,-777"
        End If
    End Sub

    ''' <summary>
    ''' Resets Lplotstr to a header carrying the track name, width and colour. It must be called
    ''' before LocalPlotLine, or points are appended to older text.
    ''' </summary>
    Private Sub LocalPrepPlot(ByVal name As String, ByVal trkW As Integer, ByVal trkC As Integer)
        Lplotstr = "OziExplorer Track Point File Version 2.0" & Environment.NewLine
        Lplotstr = Lplotstr & "WGS 84" & Environment.NewLine
        Lplotstr = Lplotstr & "Altitude is in Feet" & Environment.NewLine
        Lplotstr = Lplotstr & "Reserved 3" & Environment.NewLine
        Lplotstr = Lplotstr & "0," & trkW & "," & trkC & "," & name & ",0" & Environment.NewLine
        Lplotstr = Lplotstr & "1" & Environment.NewLine
    End Sub
    ''' <summary>
    ''' Appends one point with its break value to Lplotstr, using the same number formatting as
    ''' PointLine.
    ''' </summary>
    Public Sub LocalPlotLine(ByVal lat As Double, ByVal lon As Double, ByVal brk As Integer)
        Dim nn As Decimal = lat
        Dim ee As Decimal = lon
        Dim ns As String = nn.ToString(CultureInfo.InvariantCulture)
        Dim ew As String = ee.ToString(CultureInfo.InvariantCulture)
        Lplotstr = Lplotstr & Environment.NewLine & ns & "," & ew & "," & brk & ", -777"
    End Sub

    ''' <summary>
    ''' Writes straight to file fn instead of to Lplotstr. Each call opens the file in append mode,
    ''' creates it if it does not exist, and closes it again.
    ''' </summary>
    Public Sub LocalAddLine(ByVal fn As String, ByVal lat As Double, ByVal lon As Double, ByVal alt As Double, ByVal brk As Integer)
        Dim nn As Decimal = lat
        Dim ee As Decimal = lon
        Dim ns As String = nn.ToString(CultureInfo.InvariantCulture)
        Dim ew As String = ee.ToString(CultureInfo.InvariantCulture)
        ' Altitude passes through oziTarget.Maths.m2f before it is written as the fourth field.
        Dim ff As Double = oziTarget.Maths.m2f(alt)
        Dim newln As String = ns & "," & ew & "," & brk & "," & ff & Environment.NewLine

        Using writer = New StreamWriter(fn, True)
            writer.Write(newln)
        End Using
    End Sub



    Private Sub TrackCrew_Btn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TrackCrew_Btn.CheckedChanged
        ' Unchecking clears point file 3. Checking reprocesses the crew and reloads the crew file,
        ' but only if the display mode is not None, the crew file is ready and the file exists.
        If sender.checked = False Then
            ClearPointFile(3)
        Else
            ProcessCrewDot()
            If My.Settings.trackDisplay <> "None" And pointFileCrewReady = True Then
                If IO.File.Exists(PointFileCrew) Then
                    oziTarget.OziDotNet.oziLoadPTfile(3, PointFileCrew)
                End If
            End If
        End If
    End Sub


    Private Sub Crew_Btn_Click(sender As System.Object, e As System.EventArgs) Handles Crew_Btn.Click
        If oziTarget.Main.OEfound Then
            ' Centring needs both stored coordinates. Either one being empty skips the call.
            If Not String.IsNullOrEmpty(lastCrew.lat) AndAlso Not String.IsNullOrEmpty(lastCrew.lon) Then
                oziTarget.OziDotNet.oziCenterMapAtPosition(lastCrew.lat, lastCrew.lon)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the single shared PointFile with whatever PrepPoint leaves in Lplotstr, with no
    ''' points appended. It then loads that file under the given number. Each call rewrites the same
    ''' file, whatever the number.
    ''' </summary>
    Private Sub ClearPointFile(ByVal row As Integer)
        PrepPoint(Color.Red.ToArgb, Color.Red.ToArgb, 4)
        Using writer2 = New StreamWriter(PointFile, False)
            writer2.Write(Lplotstr)
        End Using
        If oziTarget.Main.OEfound Then
            If IO.File.Exists(PointFile) Then
                oziTarget.OziDotNet.oziLoadPTfile(row, PointFile)
            End If
        End If
    End Sub

    Private Sub displayOptions_Btn_Click(sender As System.Object, e As System.EventArgs) Handles displayOptions_Btn.Click
        ' Cycles the display mode None, then Name, then Dot, then None. The new mode is not saved
        ' to disk here.
        Select Case My.Settings.trackDisplay
            Case "None"
                My.Settings.trackDisplay = "Name"
                displayOptions_Btn.Image = My.Resources.Tracking_name
                If oziTarget.Main.OEfound Then
                    DrawPilot()
                End If
            Case "Name"
                My.Settings.trackDisplay = "Dot"
                displayOptions_Btn.Image = My.Resources.Tracking_dot
                If oziTarget.Main.OEfound Then
                    DrawPilot()
                End If
            Case "Dot"
                My.Settings.trackDisplay = "None"
                displayOptions_Btn.Image = My.Resources.trkNone
                If oziTarget.Main.OEfound Then
                    ' Switching to None hides both tracks and empties point files 2 and 3 instead
                    ' of redrawing.
                    oziTarget.OziDotNet.oziHideTrack(trk1)
                    oziTarget.OziDotNet.oziHideTrack(trk2)
                    ClearPointFile(2)
                    ClearPointFile(3)
                End If
        End Select

    End Sub
    Private Sub Btn_ShowTrack_Click(sender As System.Object, e As System.EventArgs) Handles showTrack_Btn.Click
        ' Turning the track off hides trk1 at once. Turning it on only sets the flag and the
        ' button colour, and nothing is drawn here.
        If My.Settings.trackShow = True Then
            My.Settings.trackShow = False
            showTrack_Btn.BackColor = Color.LightSteelBlue
            If oziTarget.Main.OEfound Then
                oziTarget.OziDotNet.oziHideTrack(trk1)
            End If

        Else
            My.Settings.trackShow = True
            showTrack_Btn.BackColor = Color.SteelBlue
        End If
        My.Settings.Save()
    End Sub

    Private Sub WindsOnOff_btn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles WindsOnOff_btn.CheckedChanged
        ' Skipped while loading, so the saved state of the check box does not open or close the
        ' window during start-up.
        If loading = True Then Exit Sub
        If sender.checked = True Then
            OpenWindsWindow()
            Me.TeamWindsBS.Sort = "Alt DESC"
            DressTWindsDGV()
        Else
            CloseWindsWindow()
        End If
        My.Settings.Save()
    End Sub

    Private Sub Btn_trkProj_Click(sender As System.Object, e As System.EventArgs) Handles trackProj_Btn.Click
        ' Turning projection off hides trk2. Turning it on only sets the flag.
        If My.Settings.projectTrk = True Then
            My.Settings.projectTrk = False
            trackProj_Btn.BackColor = Color.LightSteelBlue
            If oziTarget.Main.OEfound Then oziTarget.OziDotNet.oziHideTrack(trk2)
        Else
            My.Settings.projectTrk = True
            trackProj_Btn.BackColor = Color.SteelBlue
        End If
        My.Settings.Save()
    End Sub
    Private Sub drawWpt_Btn_Click(sender As System.Object, e As System.EventArgs) Handles drawWpt_Btn.Click
        If oziTarget.Main.OEfound Then
            Dim wptName As String = iPilot.pilot
            ' A waypoint is created only when the last pilot position carries a wp value.
            If lastPilot.wp <> "" Then
                Dim w1 As Integer
                oziTarget.OziDotNet.oziGetWpNumberFromName(wptName)
                w1 = oziTarget.OziDotNet.oziGetWpNumberFromName(wptName)
                ' Any nonzero number counts as an existing waypoint with this name. It is deleted
                ' first, so the new waypoint replaces it rather than adding a second one.
                If w1 Then oziTarget.OziDotNet.oziDeleteWpByNumber(w1)
                Dim bg As Integer = oziTarget.Maths.ColourToRGB(Color.Black.ToArgb)
                Dim fg As Integer = oziTarget.Maths.ColourToRGB(Color.Pink.ToArgb)
                oziTarget.OziDotNet.oziCreateWP(wptName, -1, lastPilot.wlat, lastPilot.wlon, lastPilot.alt, -1, -1, 1, -1, bg, fg, -1, _
                      "oziTarget Live - " & wptName, 8, -1, -1)
            End If
        End If
    End Sub

    Private Function StreamPanelVisible() As Boolean
        ' Guards against StreamP not yet existing, which reads as not visible.
        Return StreamP IsNot Nothing AndAlso StreamP.Visible
    End Function

    Private Sub ShowData2_Btn_Click(sender As System.Object, e As System.EventArgs) Handles ShowData2_Btn.Click
        If StreamPanelVisible() Then
            StreamP.Visible = False
        Else
            StreamP.Visible = True
            ' The panel is sized to the settings layout width only when the settings form exists.
            If settingsFrm IsNot Nothing Then
                StreamP.Size = New Size(GetSettingsPanelLayoutWidth(), StreamPanelClientHeight)
            End If
            UpdateStreamDisplay()
        End If
        ' The settings window is laid out again after either toggle, so the other panels adjust to
        ' the stream panel.
        If SettingsOpen() Then
            LayoutSettingsWindow()
        End If
    End Sub

    Private Sub UpdateStreamDisplay()
        ' Joins the request line, a blank line, any download error and the response body, skipping
        ' each part that is empty.
        Dim lines As New StringBuilder()
        If Not String.IsNullOrEmpty(lastTrackingRequestUrl) Then
            lines.AppendLine("GET " & FormatStreamRequestUrl(lastTrackingRequestUrl))
            lines.AppendLine()
        End If

        If Not String.IsNullOrEmpty(lastTrackingDownloadError) Then
            lines.AppendLine(lastTrackingDownloadError)
        End If

        If Not String.IsNullOrEmpty(lastTrackingResponseBody) Then
            lines.Append(lastTrackingResponseBody)
        End If

        RTB.Text = lines.ToString()
        ' The caret goes back to the start, so the panel always opens at the top of the text.
        RTB.SelectionStart = 0
        RTB.SelectionLength = 0
        RTB.ScrollToCaret()
    End Sub

    Private Function FormatStreamRequestUrl(url As String) As String
        If String.IsNullOrEmpty(url) Then Return ""

        ' Keeps the URL from the first case-insensitive "/v1" onward, so a path /v1/positions?x is
        ' shown without scheme or host. A URL without "/v1" is returned whole.
        Dim folderSlash As Integer = url.IndexOf("/v1", StringComparison.OrdinalIgnoreCase)
        If folderSlash >= 0 Then
            Return url.Substring(folderSlash)
        End If

        Return url
    End Function

    Private Sub RefreshStreamIfVisible()
        ' Skips the refresh while the mouse is over the text box, so text being read or selected
        ' is not replaced.
        If StreamPanelVisible() AndAlso Not streamDisplayPaused Then
            UpdateStreamDisplay()
        End If
    End Sub

    Private Sub RTB_MouseEnter(sender As System.Object, e As System.EventArgs) Handles RTB.MouseEnter
        streamDisplayPaused = True
    End Sub

    Private Sub RTB_MouseLeave(sender As System.Object, e As System.EventArgs) Handles RTB.MouseLeave
        ' Leaving the box lifts the pause and catches up at once, rather than waiting for the next
        ' download.
        streamDisplayPaused = False
        If StreamPanelVisible() Then
            UpdateStreamDisplay()
        End If
    End Sub

    'Function to Clear pilots monitored
    Private Sub ClearDataBtn_Click(sender As Object, e As EventArgs) Handles ClearDataBtn1.Click, ClearDataBtn2.Click
        ' paused is raised for the whole reset and lowered at the end.
        paused = True
        Me.DS1.DT1.Clear()
        Me.DS1.TeamWinds.Clear()
        Windreading1.Clear()
        oziTarget.OziDotNet.oziClearTrack(trk1)
        oziTarget.OziDotNet.oziClearTrack(trk2)
        ' Empties point files 1 and 2; point file 3 is not touched here.
        ClearPointFile(1)
        ClearPointFile(2)
        SetFiles(True)
        ' The ignoreBefore cut-off moves to the moment of clearing, in UTC.
        ignoreBefore = Now.ToUniversalTime
        paused = False
    End Sub

    Private Sub IgnoreHrs_ValueChanged(sender As Object, e As EventArgs) Handles IgnoreHrs.ValueChanged
        ' The settings binding sets the value while the form is built, before the saved data is
        ' loaded; saving then would overwrite it with empty tables.
        If loading Then Exit Sub
        ' Sets the cut-off that many hours back from now, in UTC. A value of 6 at 12:00 UTC gives
        ' 06:00 UTC. Rows are then pruned and the result saved.
        Me.ignoreBefore = Now.ToUniversalTime.AddHours(-CDbl(sender.value))
        CleanupStaleData()
        persistence.SaveTrackingDataSets(Me.DS1, Windreading1)
        My.Settings.Save()
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs)
        Me.WaypointnameSet()
    End Sub


    Private Sub LiveBtn_CheckedChanged(sender As Object, e As EventArgs) Handles LiveBtn.CheckedChanged
        ' Skipped while loading, so ApplyDrawMode is not run from the start-up binding.
        If loading = True Then Exit Sub
        ApplyDrawMode()
    End Sub

    Private Sub DrawBtn_Click(sender As Object, e As EventArgs) Handles DrawBtn.Click
        'This button draws the next step in the track.
        If My.Settings.CrewTracking = True Then ProcessCrewDot()
        ProcessPilotDot()
        ' The track file is marked ready only when a pilot is selected.
        If Not String.IsNullOrEmpty(iPilot.PID) Then trackFileReady = True
        DrawPilot()
        DrawCrew()
    End Sub

    Private Sub CheckWindreader()
        ' A "Winds" key in oziTarget.Main.hsh is taken to mean the winds window is already open.
        ' Otherwise a new one is shown.
        If oziTarget.Main.hsh.ContainsKey("Winds") Then Exit Sub
        Dim wns As New oziTarget.Winds
        wns.Show()
    End Sub
    Private Sub WindsExportBtn_Click(sender As Object, e As EventArgs) Handles WindsExportBtn.Click
        CheckWindreader()
        ' The export replaces the contents of both wind tables instead of adding to them.
        oziTarget.Main.wr.Clear()
        oziTarget.Main.wrs.Clear()
        ' Runs from 0 to RowCount - 1, covering every grid row. An empty grid gives 0 To -1, and
        ' the loop does not run.
        dgvCount = TwindsDGV.RowCount - 1
        For j As Integer = 0 To dgvCount
            Dim a As Double = Me.TwindsDGV.Rows(j).Cells("D_alt").Value
            Dim d As Double = Me.TwindsDGV.Rows(j).Cells("D_dir").Value
            Dim s As Double = Me.TwindsDGV.Rows(j).Cells("D_spd").Value
            ' The integer 1 is stored as the string "1" and written to every row's Colour field.
            Dim c As String = 1
            Dim nr As oziTarget.windreader.wRRow = oziTarget.Main.wr.NewRow
            nr.Alt = a
            nr.Dir = d
            nr.Spd = s
            nr.Colour = c
            oziTarget.Main.wr.Rows.Add(nr)
        Next
        ' One header row records the units and conventions the rows are read with: km/h, feet,
        ' direction To, magnetic, AMSL.
        Dim wrsrow As oziTarget.windreader.wRsRow = oziTarget.Main.wrs.NewRow
        wrsrow.Id = pilotName
        wrsrow.SpdUnits = "km/h"
        wrsrow.AltUnits = "Feet"
        wrsrow.DirToFrom = "To"
        wrsrow.DirMagTrue = "Magnetic"
        wrsrow.AglAmsl = "AMSL"
        oziTarget.Main.wrs.Rows.Add(wrsrow)
        ' ImportUpdate is called after both tables are filled, so it sees the complete set.
        oziTarget.Winds.ImportUpdate()
    End Sub

    Private Sub EditCB_CheckedChanged(sender As Object, e As EventArgs) Handles EditCB.CheckedChanged
        ' Slide and Move are kept mutually exclusive. Turning slide off removes the borders and
        ' saves the current positions.
        If sender.checked = True Then
            My.Settings.Slide = True
            My.Settings.Move = False
            moveCB.Checked = False
        Else
            My.Settings.Slide = False
            clearborders()
            savePositions()
        End If
    End Sub
    'Use a colour outut form to provide a larger number of choices than the 16 indexes in the basic colors
    Private Sub cPicker_Click(sender As Object, e As EventArgs) Handles cPicker.Click

        ' Offers the seven data panels' current colours as custom colours. Distinct drops repeats,
        ' so panels that share a colour take one slot.
        Dim custcolours As New List(Of Integer)
        custcolours.Add(oziTarget.Maths.ColourToRGB(ALT_data.BackColor.ToArgb))
        custcolours.Add(oziTarget.Maths.ColourToRGB(HDG_data.BackColor.ToArgb))
        custcolours.Add(oziTarget.Maths.ColourToRGB(SPD_data.BackColor.ToArgb))
        custcolours.Add(oziTarget.Maths.ColourToRGB(WPT_Data.BackColor.ToArgb))
        custcolours.Add(oziTarget.Maths.ColourToRGB(BRG_Data.BackColor.ToArgb))
        custcolours.Add(oziTarget.Maths.ColourToRGB(DTG_data.BackColor.ToArgb))
        custcolours.Add(oziTarget.Maths.ColourToRGB(ETE_data.BackColor.ToArgb))
        Dim colours() As Integer = custcolours.Distinct().ToArray()

        Dim colorD As New ColorDialog With {.Color = sender.BackColor, .AnyColor = False, .FullOpen = False, .CustomColors = colours}
        If colorD.ShowDialog = Windows.Forms.DialogResult.OK Then
            sender.BackColor = colorD.Color
            ' The text colour is derived from the new background, so it stays readable.
            sender.forecolor = OTGeo.Geo.GetContrastingColor(sender.backcolor)
        End If
        'be wary of errors    
        Try
            ' Runs even when the dialog is cancelled, and then copies the unchanged colours. If
            ' modifyme is Nothing or not a Control, the exception is discarded and none of the
            ' settings below are written.
            CType(modifyme, Control).BackColor = CType(sender, Control).BackColor
            CType(modifyme, Control).ForeColor = CType(sender, Control).ForeColor
            'choose which setting to change                 
            My.Settings.c1 = ALT_data.BackColor
            ' All seven panel colours are stored, whichever panel changed. They are not saved to
            ' disk here.
            My.Settings.c2 = HDG_data.BackColor
            My.Settings.c3 = SPD_data.BackColor
            My.Settings.c4 = WPT_Data.BackColor
            My.Settings.c5 = BRG_Data.BackColor
            My.Settings.c6 = DTG_data.BackColor
            My.Settings.c7 = ETE_data.BackColor
            My.Settings.c1f = ALT_data.ForeColor
            My.Settings.c2f = HDG_data.ForeColor
            My.Settings.c3f = SPD_data.ForeColor
            My.Settings.c4f = WPT_Data.ForeColor
            My.Settings.c5f = BRG_Data.ForeColor
            My.Settings.c6f = DTG_data.ForeColor
            My.Settings.c7f = ETE_data.ForeColor

        Catch ex As Exception

        End Try

    End Sub
    'End of Button/Box handling
End Class
