' Builds the OziExplorer point and track files that show the selected pilot, the crew and a
' projected bearing line, and runs the team-list, button-grid and wind-table screens of the
' tracking form. ProcessPilotDot and ProcessCrewDot read the newest tracking row, write a point
' file and set a ready flag. DrawPilot and DrawCrew later load that file into the map through
' OziDotNet and clear the flag, so a new dot shows only after a process call has run first.
' drawnlist, keyed by tracker ID, holds the last drawn R value so that unchanged rows are skipped.
' ProjectedTrackLine depends on the latscale and lonscale values that Calibration3 works out.
Imports oziTarget
Imports System.IO
Imports System.Globalization
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class TrackingFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the crew's newest position to PointFileCrew and sets pointFileCrewReady for DrawCrew;
    ''' nothing is done while crew tracking is off in settings.
    ''' </summary>
    Private Sub ProcessCrewDot()
        If My.Settings.CrewTracking = False Then
            Exit Sub
        End If
        Dim id As String = CrewID
        Dim points As Integer = -1
        Dim fc As Integer = My.Settings.CrewColour
        Dim size = Convert.ToInt32(My.Settings.CrewDotSize)
        Dim dv As New DataView
        dv.Table = DS1.DT1
        ' The filter keeps only the crew's rows, and sorting TS descending makes row 0 the newest
        ' report.
        dv.RowFilter = DataViewFilterEquals("ID", id)
        dv.Sort = "TS DESC"
        If dv.Count > 0 Then
            Try
                Dim lat As String = dv(0).Item("lat")
                Dim lon As Double = dv(0).Item("lon")
                ' R, not TS, is the value kept in drawnlist to decide whether this row has already
                ' been drawn.
                Dim tstamp As Integer = dv(0).Item("R")
                Dim ps = -1
                ' When R matches the value stored for this ID, the file is not rewritten and the
                ' ready flag keeps its current value.
                If drawnlist.TryGetValue(id, ps) Then
                    If tstamp = ps Then 'not more processing required
                        Exit Sub
                    End If
                End If
                ' Rows whose coordinates do not parse as numbers, or equal zero, are taken as
                ' having no fix and produce no dot.
                If Not Double.TryParse(lat, 0) Then Exit Sub
                If Not Double.TryParse(lon, 0) Then Exit Sub
                If lat = 0 Or lon = 0 Then Exit Sub
                ' drawnlist is updated before the file is written, so if the write throws, the
                ' catch below swallows it and this same R is skipped on later calls.
                If drawnlist.ContainsKey(id) Then
                    drawnlist(id) = tstamp
                Else
                    drawnlist.Add(id, tstamp)
                End If
                lastCrew.lat = lat
                lastCrew.lon = lon
                dv.RowFilter = DataViewFilterEquals("ID", CrewID)
                dv.Sort = "TS DESC"
                ' PrepPoint receives -1 as its first colour, the crew colour as its second and the
                ' configured dot size.
                PrepPoint(points, fc, size)
                PointLine("Crew", lat, lon, "Dot")
                ' False opens the file for overwrite, so each call leaves only the latest crew
                ' point in it.
                Using sw1 As New StreamWriter(PointFileCrew, False)
                    sw1.Write(Lplotstr)
                End Using
                pointFileCrewReady = True
            Catch ex As Exception

            End Try
        End If

    End Sub
    ''' <summary>
    ''' Does the same for the selected pilot, using that pilot's colours and size and the
    ''' trackDisplay style, and writes PointFile for DrawPilot.
    ''' </summary>
    Private Sub ProcessPilotDot()
        If String.IsNullOrEmpty(iPilot.PID) Then Exit Sub
        Dim id As String = iPilot.PID
        Dim row As DataRowView = FindLatestTrackRowView(id)
        ' Without a tracking row for this PID there is nothing to plot.
        If row Is Nothing Then Exit Sub
        Dim fc As Integer = iPilot.fgcolour
        Dim bc As Integer = iPilot.bgcolour
        Dim size As Integer = iPilot.size
        Try

            Dim lat As String = row("lat").ToString
            Dim lon As Double = Convert.ToDouble(row("lon"))
            Dim tstamp As Integer = Convert.ToInt32(row("R"))
            Dim ps As Integer = -1
            ' If R matches the last drawn value for this PID, the file is left unchanged.
            If drawnlist.TryGetValue(id, ps) Then
                If tstamp = ps Then 'no more processing required
                    Exit Sub
                End If
            End If
            If Not Double.TryParse(lat, 0) Then Exit Sub
            If Not Double.TryParse(lon, 0) Then Exit Sub
            If lat = 0 Or lon = 0 Then Exit Sub
            If drawnlist.ContainsKey(id) Then
                drawnlist(id) = tstamp
            Else
                drawnlist.Add(id, tstamp)
            End If
            PrepPoint(fc, bc, size)
            PointLine(iPilot.pilot, lat, lon, My.Settings.trackDisplay)
            Using sw1 As New StreamWriter(PointFile, False)
                sw1.Write(Lplotstr)
            End Using
            pointFileReady = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Pushes the pilot's point file, track file and projected bearing line to OziExplorer. It
    ''' returns early while no pilot is chosen, OziExplorer was not found, loading is in progress or
    ''' files are locked.
    ''' </summary>
    Private Sub DrawPilot()
        If iPilot.PID Is Nothing Then Exit Sub
        If Main.OEfound = False Then Exit Sub
        If loading = True Then Exit Sub
        If filesLocked Then Exit Sub
        If String.IsNullOrEmpty(pilot) = True _
             Or String.IsNullOrEmpty(pilotName) = True Then Exit Sub

        ' The "None" display mode clears point slot 2 and hides both tracks instead of drawing
        ' them.
        If My.Settings.trackDisplay = "None" Then
            ClearPointFile(2)
            OziDotNet.oziHideTrack(trk1)
            OziDotNet.oziHideTrack(trk2)
            Exit Sub
        End If
        ' Slot 2 is reloaded only after ProcessPilotDot has written a new file. Clearing the flag
        ' stops the same file being loaded again on every call.
        If pointFileReady Then
            OziDotNet.oziLoadPTfile(2, PointFile)
            pointFileReady = False
        End If

        ' The track file is named from the encoded PID in the app data folder.
        Dim tfile As String = Main.appData & iPilot.PID & ".plt"

        If My.Settings.trackShow And trackFileReady Then
            OziDotNet.oziLoadTrackFile(trk1, tfile)
            OziDotNet.oziShowTrack(trk1)
            trackFileReady = False
        End If
        ' With no direction known there is no bearing line. The direction text is converted to the
        ' Double parameter.
        If String.IsNullOrEmpty(lastPilot.dir) Then Exit Sub
        ' The projected line file is rewritten even when projectTrk is off. The setting only
        ' controls whether trk2 is shown.
        ProjectedTrackLine(My.Settings.extLength, lastPilot.dir)
        If My.Settings.projectTrk Then
            ' If the file is missing, trk2 is still shown with whatever was loaded into it before.
            If File.Exists(Main.appData & "ProjectedTrackLine.plt") Then
                OziDotNet.oziLoadTrackFile(trk2, Main.appData & "ProjectedTrackLine.plt")
            End If
            OziDotNet.oziShowTrack(trk2)
        Else
            OziDotNet.oziHideTrack(trk2)
        End If
        filesLocked = False
    End Sub
    ''' <summary>
    ''' Loads the crew point file into slot 3 once per new file. The flag is cleared even when the
    ''' file is missing, so a missing file is not retried until ProcessCrewDot writes it again.
    ''' </summary>
    Private Sub DrawCrew()
        If Main.OEfound = False Then Exit Sub
        If My.Settings.trackDisplay = "None" Then Exit Sub
        If pointFileCrewReady = False Then Exit Sub
        If File.Exists(PointFileCrew) Then
            OziDotNet.oziLoadPTfile(3, PointFileCrew)
        End If
        pointFileCrewReady = False
    End Sub

    ''' <summary>
    ''' Rebuilds the pilot-selection grid from a copy of Plist filtered to rows with button set. The
    ''' copy means later edits to Plist show only after this runs again, which is why the edit,
    ''' delete and clear handlers call it.
    ''' </summary>
    Private Sub MakeButtons()
        Dim teamCopy As DataTable = Plist.Copy
        Dim buttonView As New DataView(teamCopy)
        buttonView.RowFilter = "button = true"

        btnDGV.DataSource = buttonView
        ' Only column 2 stays visible, and the grid must have at least eight columns. The height
        ' is 30 pixels per button row, so 4 buttons give 120 pixels.
        With btnDGV
            .Columns(0).Visible = False
            .Columns(1).Visible = False
            .Columns(2).Visible = True
            .Columns(3).Visible = False
            .Columns(4).Visible = False
            .Columns(5).Visible = False
            .Columns(6).Visible = False
            .Columns(7).Visible = False
            .Height = buttonView.Count * 30
        End With
        btnDGV.Refresh()
    End Sub
    ''' <summary>
    ''' Sizes row 1 of T_Settings so the team grid fits every Plist row, with 8 spare pixels. With
    ''' the default 22-pixel header, 23-pixel rows and 3 rows, the height is 22 + 69 + 8 = 99.
    ''' </summary>
    Private Sub SetPilotListHeight()
        If Me.DesignMode Then Exit Sub

        Dim formHost As Control = T_Settings.FindForm()
        If formHost Is Nothing Then formHost = Me
        ' Layout is suspended on the hosting form and resumed in Finally, so an exception cannot
        ' leave it suspended.
        formHost.SuspendLayout()
        Try
            Dim rowCount As Integer = Plist.Rows.Count
            ' An empty list still gets room for one row.
            If rowCount < 1 Then rowCount = 1

            Dim headerHeight As Double = 22
            Dim rowHeight As Double = 23
            ' The grid's real header and row heights replace the defaults when they can be read.
            ' Any failure keeps the defaults.
            Try
                headerHeight = TrackedDGV.ColumnHeadersHeight
                If TrackedDGV.Rows.Count > 0 Then rowHeight = TrackedDGV.Rows(0).Height
            Catch ex As Exception
            End Try

            Dim desired As Integer = CInt(headerHeight + (rowCount * rowHeight) + 8)

            T_Settings.RowStyles(1).Height = desired
        Finally
            formHost.ResumeLayout(False)
        End Try

        ' The settings window is laid out again only when it is open and no layout pass is already
        ' running, which keeps the two methods from calling each other in a loop.
        If SettingsOpen() AndAlso Not settingsLayoutInProgress Then
            LayoutSettingsWindow()
        End If
    End Sub

    ''' <summary>
    ''' Opens a colour picker set to the clicked control's back colour. Cancelling leaves the colour
    ''' unchanged.
    ''' </summary>
    Private Sub T1Colour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cDialog As New ColorDialog()
        cDialog.Color = sender.BackColor
        If cDialog.ShowDialog() = DialogResult.OK Then
            sender.BackColor = cDialog.Color
        End If
    End Sub

    ''' <summary>
    ''' Pausing here turns the R indicator red, the same state that the pause checkbox and Edit mode
    ''' produce.
    ''' </summary>
    Private Sub Pilot_Enter(sender As Object, e As EventArgs)
        paused = True
        R.BackColor = Color.Red
    End Sub

    Private Sub addRow_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addRow_Btn.Click
        Plist.Rows.Add()
        SetPilotListHeight()
    End Sub
    ''' <summary>
    ''' Empties the team list and the saved pilot selection, resets iPilot and clears both tracks
    ''' and point slots 1 and 2. The settings changes are not saved here.
    ''' </summary>
    Private Sub ClearAll_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAll_Btn.Click
        Plist.Clear()
        SetPilotListHeight()
        MakeButtons()
        My.Settings.Pilot = ""
        My.Settings.Pilotname = ""
        btnDGV.Visible = False
        iPilot = New PilotInfo
        OziDotNet.oziClearTrack(trk1)
        OziDotNet.oziClearTrack(trk2)
        ClearPointFile(1)
        ClearPointFile(2)
    End Sub
    Private Sub delRow_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delRow_Btn.Click

        Try
            ' The current cell's row is selected first, so a row that only holds the cursor is
            ' deleted as well.
            Dim ind As Integer = TrackedDGV.CurrentCell.RowIndex
            TrackedDGV.Rows(ind).Selected = True
        Catch ex As Exception
        End Try
        ' The member is deleted from the team list through its bound row; removing only the grid
        ' row (as Mono's grid does) would leave it to come back at Done.
        For Each dataGridViewRow As DataGridViewRow In TrackedDGV.SelectedRows.Cast(Of DataGridViewRow)().ToList()
            CType(dataGridViewRow.DataBoundItem, DataRowView).Delete()
        Next
        SetPilotListHeight()
        MakeButtons()
    End Sub

    ''' <summary>
    ''' Hiding the data group also hides DGV_Panel, but showing the group leaves DGV_Panel as it is.
    ''' </summary>
    Private Sub ShowData_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowData_Btn.Click
        If GroupBox2.Visible = False Then
            GroupBox2.Visible = True
        Else
            GroupBox2.Visible = False
            DGV_Panel.Visible = False
        End If
        If SettingsOpen() Then
            LayoutSettingsWindow()
        End If
    End Sub

    ''' <summary>
    ''' Makes the clicked button row the selected pilot, using its raw PID and name, and passes
    ''' control to SelectPilot.
    ''' </summary>
    Private Sub BtnDGV_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles btnDGV.CellClick
        pilot = btnDGV.Rows(e.RowIndex).Cells("PID").Value.ToString
        pilotName = btnDGV.Rows(e.RowIndex).Cells("pilot").Value.ToString
        SelectPilot(True)
    End Sub

    ''' <summary>
    ''' Copies the pilot's flight-wind readings into the team winds table, one row per altitude. The
    ''' tracking rows are read oldest first, so a later reading at the same altitude replaces an
    ''' earlier one, and the table ends up holding the newest reading for each altitude.
    ''' </summary>
    Private Sub FlightWindUpdate()
        If TWDGVPause Then Exit Sub
        If WindsOpen() = False Then Exit Sub
        Dim windTable As Windreading.wRDataTable = Windreading1.wR
        dv3 = windTable.DefaultView
        Dim dv As DataView = DS1.DT1.DefaultView
        ' The filter and sort are applied to DT1's DefaultView, which is shared by everything else
        ' that uses that default view.
        dv.RowFilter = DataViewFilterEquals("ID", iPilot.PID)
        dv.Sort = "TS Asc"
        If dv.Count = 0 Then Exit Sub
        For Each k In dv
            If IsDBNull(k.item("fwalt")) Then Continue For
            Dim altText As String = CStr(k.item("fwalt"))
            Dim altValue As Double = 0
            ' Rows whose fwalt is null or not numeric are skipped.
            If Double.TryParse(altText, altValue) = False Then Continue For
            Dim fwAlt As Double = CDbl(k.item("fwalt"))
            Dim fwDir As Double = CDbl(k.item("fwdir"))
            Dim fwSpd As Double = CDbl(k.item("fwspd"))
            ' The altitude is formatted with the invariant culture so that the filter expression
            ' uses a dot as the decimal separator.
            dv3.RowFilter = DataViewFilterEquals("Alt", fwAlt.ToString(CultureInfo.InvariantCulture))
            dv3.Sort = "Alt Desc"
            ' Exactly one existing row at this altitude is deleted and then replaced. If two or
            ' more rows match, nothing is deleted and nothing is added.
            If dv3.Count = 1 Then dv3.Delete(0)
            If dv3.Count = 0 Then
                Dim windRow As Windreading.wRRow = CType(windTable.NewRow, Windreading.wRRow)
                windRow.Alt = fwAlt
                windRow.Dir = fwDir
                windRow.Spd = fwSpd
                windTable.Rows.Add(windRow)
            End If
        Next
        TeamWindsBS.Sort = "Alt DESC"
        TwindsDGV.ClearSelection()
        DressTWindsDGV()
    End Sub

    ''' <summary>
    ''' The colour, BG and FG cells hold ARGB integers. Each is painted in its own colour for both
    ''' text and background, selected or not, so the cell shows as a plain swatch. Each cell has its
    ''' own Try, so a null or bad value in one cell does not stop the others.
    ''' </summary>
    Private Sub TrackedDGV_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles TrackedDGV.RowPrePaint
        Dim i As Integer = e.RowIndex
        Dim st1 As String
        Dim fc As Color
        Try
            st1 = "colour"
            fc = Color.FromArgb(TrackedDGV.Rows(i).Cells(st1).Value)
            With TrackedDGV.Rows(i).Cells(st1).Style
                .BackColor = fc
                .ForeColor = fc
                .SelectionBackColor = fc
                .SelectionForeColor = fc
            End With
        Catch ex As Exception
        End Try
        Try
            st1 = "BG"
            fc = Color.FromArgb(TrackedDGV.Rows(i).Cells(st1).Value)
            With TrackedDGV.Rows(i).Cells(st1).Style
                .BackColor = fc
                .ForeColor = fc
                .SelectionBackColor = fc
                .SelectionForeColor = fc
            End With
        Catch ex As Exception
        End Try
        Try
            st1 = "FG"
            fc = Color.FromArgb(TrackedDGV.Rows(i).Cells(st1).Value)
            With TrackedDGV.Rows(i).Cells(st1).Style
                .BackColor = fc
                .ForeColor = fc
                .SelectionBackColor = fc
                .SelectionForeColor = fc
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' After each rebind, the button grid and the column layout are rebuilt to match the new data.
    ''' </summary>
    Private Sub TrackedDGV_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles TrackedDGV.DataBindingComplete
        MakeButtons()
        DGVdressing()
    End Sub

    ''' <summary>
    ''' Toggles between edit mode and tracking mode, using TrackedDGV.Enabled as the state. Entering
    ''' edit mode pauses tracking, enables the list buttons and clears point slots 1 and 2. Leaving
    ''' it saves the list, reloads iPilot and rebuilds the buttons and files before tracking
    ''' resumes.
    ''' </summary>
    Private Sub EditList_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditList_Btn.Click
        If TrackedDGV.Enabled = False Then
            PauseB.Checked = True
            paused = True
            R.BackColor = Color.Red
            EditList_Btn.Text = "Done"
            EditList_Btn.BackColor = Color.LightSeaGreen
            TrackedDGV.Enabled = True
            Export_Btn.Enabled = True
            Import_Btn.Enabled = True
            ClearAll_Btn.Enabled = True
            addRow_Btn.Enabled = True
            delRow_Btn.Enabled = True
            ClearPointFile(1)
            ClearPointFile(2)
            ApplyDrawMode()
        Else
            ' The grid's pending edit of the current row is ended, so Plist holds it.
            TrackedDGV.BindingContext(Plist).EndCurrentEdit()
            TrackedDGV.Enabled = False
            EditList_Btn.Text = "Edit"
            SetPilotListHeight()
            EditList_Btn.BackColor = Color.LightSteelBlue
            TrackedDGV.ClearSelection()
            ' The list is saved only after the current edit has been committed above, so the last
            ' cell typed is included.
            persistence.SaveTeamList(Plist)
            Export_Btn.Enabled = False
            Import_Btn.Enabled = False
            ClearAll_Btn.Enabled = False
            addRow_Btn.Enabled = False
            delRow_Btn.Enabled = False
            ' iPilot is refreshed before SetFiles and Updatefiles run, so they work from the
            ' edited list's pilot.
            UpdatePilotInfo()
            RemoveWpts()
            trimDone = False
            MakeButtons()
            SetFiles(False)
            Updatefiles()
            PauseB.Checked = False
            paused = False
            R.BackColor = Color.Orange
            ApplyDrawMode()
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected team row into iPilot and the pilot and pilotName fields, then stores the
    ''' choice in settings. It returns False, changing nothing, when no row is found.
    ''' </summary>
    Private Function UpdatePilotInfo() As Boolean
        Dim r1 As DS1.teamDTRow = FindTeamListRow()
        If r1 Is Nothing Then Return False
        lastcount = 0
        iPilot.id = r1.Id
        ' iPilot.PID is the encoded form of PID and PC, while pilot keeps the raw PID.
        iPilot.PID = EncodeID(r1.PID, r1.PC)
        iPilot.pilot = r1.pilot
        iPilot.PC = r1.PC
        iPilot.retrieve = r1.retrieve
        iPilot.trk = r1.trk
        iPilot.width = Convert.ToInt32(r1.width)
        iPilot.button = r1.button
        iPilot.colour = r1.colour
        iPilot.bgcolour = r1.BG
        iPilot.fgcolour = r1.FG
        iPilot.size = r1.Size
        ' A null Key becomes Nothing rather than raising the typed-row exception.
        iPilot.key = If(r1.IsKeyNull(), Nothing, r1.Key)
        pilot = r1.PID
        pilotName = r1.pilot
        ' A failure while saving settings is ignored, and the method still returns True.
        Try
            My.Settings.Pilot = pilot
            My.Settings.Pilotname = pilotName
            My.Settings.Save()
            persistence.SaveLastPilot(pilot, pilotName)
        Catch ex As Exception

        End Try
        Return True
    End Function

    Private Sub PilotSel_Click(sender As Object, e As EventArgs) Handles PilotSel.Click
        Me.SuspendLayout()
        If btnDGV.Visible Then
            btnDGV.Visible = False
        Else
            btnDGV.Visible = True
        End If
        Me.ResumeLayout()
        My.Settings.Save()
        TeamwindsDisplay()
    End Sub

    ''' <summary>
    ''' Closes both child windows and pauses downloading before the form is hidden. The form is not
    ''' closed.
    ''' </summary>
    Private Sub HideBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideBtn.Click
        If SettingsOpen() Then CloseSettingsWindow()
        If WindsOpen() Then CloseWindsWindow()
        PauseDownloadForHide()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes ProjectedTrackLine.plt as a four-point track: the pilot, the end of a line lineLength
    ''' long toward bearing wind, and two arrowhead points. latscale and lonscale are (origin minus
    ''' the point 5000 grid units away) / 5. Subtracting cos and sin multiples of them therefore
    ''' moves toward grid Y and grid X, so wind 90 leaves the latitude almost unchanged and shifts
    ''' only the longitude.
    ''' </summary>
    Public Sub ProjectedTrackLine(lineLength As Double, wind As Double)
        Calibration3(CDbl(lastPilot.lat), CDbl(lastPilot.lon))
        Dim wRad As Double = Maths.degtorad(wind)
        Dim reciprocal As Double = Maths.calcRecip(wind)
        Dim reciprocalRad As Double = Maths.degtorad(reciprocal)

        Dim plat2 As Double = CDbl(lastPilot.lat)
        Dim plon2 As Double = CDbl(lastPilot.lon)
        Dim slat As Double = CDbl(lastPilot.lat) - (Math.Cos(wRad) * (lineLength * latscale))
        Dim slon As Double = CDbl(lastPilot.lon) - (Math.Sin(wRad) * (lineLength * lonscale))
        Dim s1Lat As Double, s1Lon As Double, s2Lat As Double, s2Lon As Double

        Dim headDist As Double = 0.2
        Dim arrowAngle As Double = 15.0 'Line angle from track line in degrees

        ' Mod keeps the sign, so a reciprocal of 10 gives -5 here. Cos and Sin give the same
        ' result for -5 and 355.
        Dim tR As Double = Maths.degtorad((reciprocal - arrowAngle) Mod 360.0)
        s1Lat = slat - (Math.Cos(tR) * (headDist * latscale))
        s1Lon = slon - (Math.Sin(tR) * (headDist * lonscale))

        ' The second head point lies on the shaft, at 0.75 of headDist (0.15) back from the end.
        s2Lat = slat - (Math.Cos(reciprocalRad) * ((headDist * 0.75) * latscale))
        s2Lon = slon - (Math.Sin(reciprocalRad) * ((headDist * 0.75) * lonscale))

        Dim BrgColour As String = Maths.ColourToRGB(My.Settings.BrgColour)

        Dim l1 As String
        Dim fl As New StringBuilder
        fl.Append("OziExplorer Track Point File Version 2.1" & vbLf)
        fl.Append("WGS 84" & vbLf)
        fl.Append("Altitude Is in Feet" & vbLf)
        fl.Append("Reserved 3" & vbLf)
        l1 = "0,"
        l1 &= My.Settings.extWidth & ","
        l1 &= BrgColour & ","
        l1 &= pilotName & " Brg line"
        l1 &= ",0,0,2,8421376,-1,1"
        fl.Append(l1 & vbLf)
        ' 4 is the point count. The first point has segment flag 1 to start the line, and the
        ' other three have flag 0 so they join it: pilot, end, barb, then back to the shaft.
        l1 = "4" & vbLf
        fl.Append(l1)

        'Now write the track data
        l1 = plat2 & "," & plon2 & ",1,   -1.0,   -1.4583333, 29-Dec-99, 11:00:00 AM" & vbLf
        fl.Append(l1)
        l1 = slat & "," & slon & ",0,   -1.0,   -1.4583333, 29-Dec-99, 11:00:00 AM" & vbLf
        fl.Append(l1)
        l1 = s1Lat & "," & s1Lon & ",0,   -1.0,   -1.4583333, 29-Dec-99, 11:00:00 AM" & vbLf
        fl.Append(l1)
        l1 = s2Lat & "," & s2Lon & ",0,   -1.0,   -1.4583333, 29-Dec-99, 11:00:00 AM" & vbLf
        fl.Append(l1)
        Using sw1 As New StreamWriter(Main.appData & "ProjectedTrackLine.plt", False)
            sw1.WriteLine(fl.ToString)
        End Using

    End Sub

    ''' <summary>
    ''' Every change re-applies the draw mode and requests fresh tracking data, so unpausing does
    ''' not wait for the next poll.
    ''' </summary>
    Private Sub PauseB_CheckedChanged(sender As Object, e As EventArgs) Handles PauseB.CheckedChanged
        If loading Then Exit Sub
        If sender.checked Then
            paused = True
            R.BackColor = Color.Red
        Else
            paused = False
            R.BackColor = Color.Orange
        End If
        ApplyDrawMode()
        RequestTrackingData() 'ensure latest record found
    End Sub
    ''' <summary>
    ''' Works out the degrees of latitude and longitude per 1000 grid units at this position. The
    ''' result is cached by abs(lat + lon): if the sum moves less than 0.02 and both scales are
    ''' nonzero, nothing is recomputed. For example, 51.50,-0.10 (sum 51.40) followed by 51.45,-0.12
    ''' (sum 51.33) differs by 0.07 and is recomputed.
    ''' </summary>
    Private Sub Calibration3(lat As Double, lon As Double)
        If Math.Abs(Math.Abs(lat + lon) - calPosition2) < 0.02 And latscale <> 0 And lonscale <> 0 Then
            Exit Sub
        End If
        calPosition2 = Math.Abs(lat + lon)
        Dim ssunit As String
        Dim sgridUnit As IntPtr
        Dim sgridX As Double = 0
        Dim sgridY As Double = 0
        Dim wgsY As String
        Dim wgslat1 As Double = 0
        Dim wgslon1 As Double = 0
        Dim D1 As String
        Dim D2, D3, D4, D5, D6, d8, D9 As Double
        ssunit = ""
        OziDotNet.oziConvertLL2Grid(1, lat, lon, ssunit, sgridUnit, sgridX, sgridY, D2, D3, D4, D5, D6, d8, D9)
        ' The grid zone text comes back as an ANSI string pointer and is passed into the reverse
        ' conversions.
        D1 = Marshal.PtrToStringAnsi(sgridUnit)
        ' A latitude of exactly 0 is treated as southern.
        If lat > 0 Then wgsY = "N" Else wgsY = "S"
        OziDotNet.oziConvertGrid2LL(1, D1, wgsY, sgridX, sgridY + 5000, "WGS 84", wgslat1, wgslon1, D2, D3, D4, D5, D6, d8, D9)

        ' The point 5000 grid units away in Y gives the latitude scale, and the point 5000 away in
        ' X gives the longitude scale below. Both are divided by 5, so they are per 1000 grid
        ' units.
        latscale = (lat - wgslat1) / 5

        OziDotNet.oziConvertGrid2LL(1, D1, wgsY, sgridX + 5000, sgridY, "WGS 84", wgslat1, wgslon1, D2, D3, D4, D5, D6, d8, D9)

        lonscale = (lon - wgslon1) / 5
    End Sub
    Private Sub DGVdressing()
        With TrackedDGV
            .Columns(0).Visible = False
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            ' Column 1 is fixed at 76 pixels and column 2 takes the remaining width, at least 100
            ' pixels so the names can be read.
            .Columns(1).MinimumWidth = 76
            .Columns(1).Width = 76
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(2).MinimumWidth = 100
            .ClearSelection()
        End With
    End Sub
    ''' <summary>
    ''' Shows or hides the four waypoint labels together according to ShowWptData, with layout
    ''' suspended while they change.
    ''' </summary>
    Private Sub SetWPTview()
        Me.SuspendLayout()
        If My.Settings.ShowWptData Then
            T_WpBrg.Visible = True
            T_WpName.Visible = True
            T_WpETE.Visible = True
            T_WpDtg.Visible = True
        Else
            T_WpBrg.Visible = False
            T_WpName.Visible = False
            T_WpETE.Visible = False
            T_WpDtg.Visible = False
        End If
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Stores the toggle, refreshes the waypoint and team-wind displays, and saves settings. It
    ''' does nothing during loading.
    ''' </summary>
    Private Sub WptData_btn_CheckedChanged(sender As Object, e As EventArgs) Handles wptData_btn.CheckedChanged
        If loading Then Exit Sub
        If sender.checked Then
            My.Settings.ShowWptData = True
        Else
            My.Settings.ShowWptData = False
        End If
        SetWPTview()
        TeamwindsDisplay()
        My.Settings.Save()
    End Sub
    Private Sub PilotSel2_CheckedChanged(sender As Object, e As EventArgs)
        If loading Then Exit Sub
        If sender.checked Then
            btnDGV.Visible = True
        Else
            btnDGV.Visible = False
        End If
    End Sub
    Private Sub PilotSel2_TextChanged(sender As Object, e As EventArgs)
        UpdatePilotInfo()
    End Sub

    ''' <summary>
    ''' Starts Lplotstr over from scratch with a point-file header and one style line. Callers call
    ''' PointLine after it and then write Lplotstr to their point file. Both colours pass through
    ''' Maths.ColourToRGB before they are written.
    ''' </summary>
    Private Sub PrepPoint(ByVal fc As Integer, ByVal bc As Integer, ByVal size As Integer)
        fc = Maths.ColourToRGB(fc)
        bc = Maths.ColourToRGB(bc)
        Lplotstr = "OziExplorer Point File Version 1.0" & Environment.NewLine
        Lplotstr += "WGS 84" & Environment.NewLine
        Lplotstr += "Reserved 1" & Environment.NewLine
        Lplotstr += "Reserved 2" & Environment.NewLine
        Lplotstr += fc & "," & bc & "," & size & ",8,0,0,-777"
    End Sub

End Class
