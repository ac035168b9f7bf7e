' Partial TrackingFrm code that settles which pilot is tracked, rebuilds that pilot's stored data
' and map drawing, and manages the winds and settings windows that sit beside the main form. A
' pilot is resolved from the saved last-pilot profile, then My.Settings, then inference from track
' files, or else from the team row with the newest track timestamp. UpdatePilotInfo,
' ApplySelectedPilot and RequestTrackingData then run in that order. The shared flags loading,
' paused and firstRun gate downloads and the draw timer. The two side windows are built on demand
' by moving existing panels out of FlowLayoutPanel1 into new forms. Their positions are kept
' chained through LocationChanged handlers, with syncingWindowPositions stopping the handlers from
' re-triggering each other.
Partial Public Class TrackingFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While loading is True, most methods here return at once, so nothing is requested or drawn
    ''' during form start-up.
    ''' </summary>
    Dim loading As Boolean = True, firstRun As Boolean = True, startdate As Date, webError As Boolean = False
    Dim lastTrackingRequestUrl As String = "", lastTrackingResponseBody As String = "", lastTrackingDownloadError As String = ""
    Dim streamDisplayPaused As Boolean = False
    Dim _downloadRateLimitBackoff As New TrackingHttpRateLimitBackoff()

    ''' <summary>
    ''' These two tracks are hidden each time ApplySelectedPilot switches pilots.
    ''' </summary>
    Dim trk1 As oziTarget.OziDotNet.Track = oziTarget.Main.T43
    Dim trk2 As oziTarget.OziDotNet.Track = oziTarget.Main.T44
    Private rowOffset As Integer = 961
    ''' <summary>
    ''' Starts True, so RequestTrackingData does nothing until a pilot is applied and PauseB's state
    ''' has been read.
    ''' </summary>
    Private paused As Boolean = True
    Dim pilot As String = "", pilotName As String = ""

    Dim PrevPilot As String = "", filesLocked As Boolean = False
    ' config files created by Ozilive
    ' ozilive.pnt is for the pilot
    ' oziliveCrew.pnt is for the team
    Dim pointFileReady As Boolean = False, pointFileCrewReady As Boolean = False, trackFileReady As Boolean = False
    ''' <summary>
    ''' Set only when PauseDownloadForHide really stopped a running timer, so ResumeDownloadIfHidden
    ''' restarts only what it stopped.
    ''' </summary>
    Private downloadPausedByHide As Boolean = False
    Private slideHandlersRegistered As Boolean = False
    Private allowSettingsClose As Boolean = False
    Private allowWindsClose As Boolean = False
    Private settingsLayoutInProgress As Boolean = False
    ''' <summary>
    ''' Moving one window raises LocationChanged on the others; this flag makes those nested events
    ''' return instead of bouncing positions back and forth.
    ''' </summary>
    Private syncingWindowPositions As Boolean = False
    Private satelliteHandlersRegistered As Boolean = False
    Const SettingsPanelContentWidth As Integer = 233
    ''' <summary>
    ''' 233 + 28 = 261 px outer width. It is used as both the minimum and maximum width, so the
    ''' settings window cannot be resized sideways.
    ''' </summary>
    Const SettingsFormOuterWidth As Integer = SettingsPanelContentWidth + 28
    ''' <summary>
    ''' 233 + 6 = 239 px client width, leaving 3 px of form padding on each side of the 233 px
    ''' panel.
    ''' </summary>
    Const SettingsFormClientWidth As Integer = SettingsPanelContentWidth + 6
    Private StreamPanelClientHeight As Integer = 186

    Dim sw1 As New Stopwatch, sw2 As New Stopwatch, sw3 As New Stopwatch
    Dim dtRec As New DS1.DT1DataTable
    Dim Plist As New DS1.teamDTDataTable
    Dim onscreen As New Hashtable
    Dim PointFile As String = oziTarget.Main.appData + "ozilive.pnt"
    Dim PointFileCrew As String = oziTarget.Main.appData + "oziliveCrew.pnt"
    Public nList As New List(Of String)
    Public trimDone As Boolean = False
    Public lastPilot As New ResultData
    Public lastCrew As New ResultData
    Public iPilot As New PilotInfo
    Dim CrewID As String = common.EncodeID(oziTarget.Main.OTL_Id, True)

    Dim TWDGVPos As Integer = 0
    Dim TWDGVCount As Integer = 0
    Dim TWDGVRows As Integer = 5
    Dim wptList As New List(Of String)
    ''' <summary>
    ''' Keyed by pilot ID. The active pilot's entry is removed each time that pilot is re-applied or
    ''' restored, before ProcessPilotDot runs.
    ''' </summary>
    Dim drawnlist As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Created on first access with the appData folder, then reused for every later call.
    ''' </summary>
    Private ReadOnly Property persistence As TrackingPersistence
        Get
            If _persistence Is Nothing Then
                _persistence = New TrackingPersistence(oziTarget.Main.appData)
            End If
            Return _persistence
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fills pilot and pilotName in priority order: saved profile, then My.Settings, then inference
    ''' from track files against Plist. Returns True if either value is non-empty; on failure both
    ''' fields are left empty.
    ''' </summary>
    Private Function ResolveSavedPilotIdentity() As Boolean
        Dim savedProfile = persistence.LoadLastPilot()
        If savedProfile.IsSet Then
            pilot = If(savedProfile.PID, "").Trim()
            pilotName = If(savedProfile.Name, "").Trim()
        Else
            pilot = If(My.Settings.Pilot, "").Trim()
            pilotName = If(My.Settings.Pilotname, "").Trim()
        End If

        ' A "PAA01" ID with no name is treated as unset, so the track-file inference below still
        ' gets a chance.
        If pilot = "PAA01" AndAlso String.IsNullOrEmpty(pilotName) Then
            pilot = ""
            pilotName = ""
        End If

        If String.IsNullOrEmpty(pilot) AndAlso String.IsNullOrEmpty(pilotName) Then
            Dim inferredProfile = persistence.InferLastPilotFromTrackFiles(Plist)
            If inferredProfile.IsSet Then
                pilot = inferredProfile.PID
                pilotName = inferredProfile.Name
            End If
        End If

        Return Not String.IsNullOrEmpty(pilot) OrElse Not String.IsNullOrEmpty(pilotName)
    End Function

    ''' <summary>
    ''' Returns True at once if a pilot is already active. It never calls ApplySelectedPilot or
    ''' RequestTrackingData; it only sets pilot info and the pause indicator.
    ''' </summary>
    Private Function EnsureActivePilot() As Boolean
        If Not String.IsNullOrEmpty(iPilot.PID) Then Return True

        If ResolveSavedPilotIdentity() Then
            If UpdatePilotInfo() Then
                PilotSel.Text = pilotName
                firstRun = False
                paused = PauseB.Checked()
                R.BackColor = If(paused, Color.Red, Color.Orange)
                Return True
            End If
        End If

        Dim selectedRow As DS1.teamDTRow = Nothing
        ' Tick zero is earlier than any parsed timestamp, so the first parsable row always wins at
        ' first. The >= test lets a later Plist row win a tie.
        Dim selectedRowSeen As New DateTime(0)
        For Each prow As DS1.teamDTRow In Plist.Rows
            ' Reading fields of a deleted DataRow throws, so deleted rows are skipped.
            If prow.RowState = DataRowState.Deleted Then Continue For
            Dim teamRow = FindLatestTrackRowView(common.EncodeID(prow.PID, prow.PC))
            If teamRow IsNot Nothing Then
                Dim seen As Date
                ' TS is parsed with the invariant culture, taken as UTC when it carries no offset,
                ' and normalised to UTC. Rows whose TS cannot be parsed are ignored.
                If Date.TryParse(teamRow.Item("TS").ToString, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, seen) Then
                    If seen >= selectedRowSeen Then
                        selectedRowSeen = seen
                        selectedRow = prow
                    End If
                End If
            End If
        Next

        ' No team member has a parsable track timestamp, so no pilot can be chosen.
        If selectedRow Is Nothing Then Return False

        pilot = selectedRow.PID
        pilotName = selectedRow.pilot
        If Not UpdatePilotInfo() Then Return False

        PilotSel.Text = pilotName
        firstRun = False
        paused = PauseB.Checked()
        R.BackColor = If(paused, Color.Red, Color.Orange)
        Return True
    End Function

    ''' <summary>
    ''' With an active pilot it reloads stored tracks and asks for fresh data. Otherwise it tries
    ''' the saved identity and selects it without clearing the readouts.
    ''' </summary>
    Private Sub ActivateSavedPilotIfNeeded()
        If loading Then Return

        If Not String.IsNullOrEmpty(iPilot.PID) Then
            RestorePersistedTracks()
            RequestTrackingData()
            Return
        End If

        If ResolveSavedPilotIdentity() Then
            SelectPilot(False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the display for the current pilot without hiding trk1/trk2, clearing the point file
    ''' or resetting readouts, unlike ApplySelectedPilot.
    ''' </summary>
    Private Sub RestorePersistedTracks()
        If loading OrElse String.IsNullOrEmpty(iPilot.PID) Then
            Return
        End If

        ' lastcount is set to zero before ProcessNewData(True), so processing is not tied to the
        ' previous count.
        lastcount = 0
        ProcessNewData(True)
        FlightWindUpdate()

        If oziTarget.Main.OEfound Then
            ' The draw timer is stopped during the redraw; ApplyDrawMode restarts it according to
            ' the Live setting and the pause state.
            TimerDraw.Stop()
            pointFileReady = False
            If drawnlist.ContainsKey(iPilot.PID) Then drawnlist.Remove(iPilot.PID)
            ProcessPilotDot()
            trackFileReady = True
            DrawPilot()
            If My.Settings.CrewTracking Then ProcessCrewDot()
            DrawCrew()
            ApplyDrawMode()
        End If
    End Sub

    ''' <summary>
    ''' Stops if neither ID nor name is set, or if UpdatePilotInfo fails. By default it clears the
    ''' readouts before applying the pilot and requesting data.
    ''' </summary>
    Private Sub SelectPilot(Optional resetDisplayFields As Boolean = True)
        If String.IsNullOrEmpty(pilot) AndAlso String.IsNullOrEmpty(pilotName) Then Return
        If Not UpdatePilotInfo() Then Return

        PilotSel.Text = pilotName
        ' The pilot ID is written to RTB only when the stream panel is not visible.
        If Not StreamPanelVisible() Then RTB.Text = pilot
        ErrorMsg.Text = "" : ErrorMsg.BackColor = Color.Silver
        If firstRun Then firstRun = False
        paused = PauseB.Checked()
        If paused Then R.BackColor = Color.Red Else R.BackColor = Color.Orange
        ApplySelectedPilot(resetDisplayFields)
        RequestTrackingData()
    End Sub

    ''' <summary>
    ''' Defaults to keeping the readouts, unlike SelectPilot, which defaults to clearing them.
    ''' </summary>
    Private Sub ApplySelectedPilot(Optional resetDisplayFields As Boolean = False)
        If String.IsNullOrEmpty(iPilot.PID) Then Return

        TimerDraw.Stop()
        pointFileReady = False
        If drawnlist.ContainsKey(iPilot.PID) Then drawnlist.Remove(iPilot.PID)
        If resetDisplayFields Then
            ALT_data.Text = "--"
            HDG_data.Text = "--"
            BRG_Data.Text = "--"
            SPD_data.Text = "--"
            WPT_Data.Text = "--"
            DTG_data.Text = "--"
            ETE_data.Text = "--:--"
            Windreading1.wR.Clear()
        End If
        lastcount = 0
        ProcessNewData(True)
        FlightWindUpdate()
        ' Map work runs only when oziTarget.Main.OEfound is set, but ApplyDrawMode below always
        ' runs.
        If oziTarget.Main.OEfound Then
            oziTarget.OziDotNet.oziHideTrack(trk1)
            oziTarget.OziDotNet.oziHideTrack(trk2)
            ClearPointFile(2)
            ProcessPilotDot()
            trackFileReady = True
            DrawPilot()
            If My.Settings.CrewTracking Then ProcessCrewDot()
            DrawCrew()
        End If
        ApplyDrawMode()
    End Sub

    ''' <summary>
    ''' Match priority: a row matching both ID and name, then the first ID-only match, then the
    ''' first exact name match, else Nothing. IDs compare case-insensitively or through
    ''' common.PilotIdsMatch; names compare ordinally.
    ''' </summary>
    Private Function FindTeamListRow() As DS1.teamDTRow
        Dim pidMatch As DS1.teamDTRow = Nothing

        For Each prow As DS1.teamDTRow In Plist.Rows
            If prow.RowState = DataRowState.Deleted Then Continue For

            Dim pidRowMatch = Not String.IsNullOrEmpty(pilot) AndAlso (String.Equals(prow.PID, pilot, StringComparison.OrdinalIgnoreCase) OrElse common.PilotIdsMatch(prow.PID, pilot))
            Dim nameRowMatch = Not String.IsNullOrEmpty(pilotName) AndAlso String.Equals(prow.pilot, pilotName, StringComparison.Ordinal)
            If pidRowMatch AndAlso nameRowMatch Then Return prow
            If pidRowMatch AndAlso pidMatch Is Nothing Then pidMatch = prow
        Next

        If pidMatch IsNot Nothing Then Return pidMatch

        If Not String.IsNullOrEmpty(pilotName) Then
            For Each prow As DS1.teamDTRow In Plist.Rows
                If prow.RowState = DataRowState.Deleted Then Continue For
                If String.Equals(prow.pilot, pilotName, StringComparison.Ordinal) Then Return prow
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Each guard must pass: not loading, not paused, a pilot set, and the background worker idle,
    ''' so requests never overlap.
    ''' </summary>
    Private Sub RequestTrackingData()
        If loading OrElse paused Then Return
        If String.IsNullOrEmpty(iPilot.PID) Then Return
        If BackgroundGetData.IsBusy Then Return
        ReqData()
    End Sub

    Private Sub PauseDownloadForHide()
        If Not TimerDownload.Enabled Then Return
        TimerDownload.Stop()
        downloadPausedByHide = True
    End Sub

    Private Sub ResumeDownloadIfHidden()
        ' The flag is cleared only when every condition holds, so a resume blocked by loading,
        ' firstRun, pause or hidden state stays pending for a later call.
        If Not downloadPausedByHide OrElse loading OrElse firstRun OrElse paused OrElse Not Visible Then Return
        downloadPausedByHide = False
        If Not TimerDownload.Enabled Then TimerDownload.Enabled = True
        TimerDownload.Start()
        RequestTrackingData()
    End Sub

    ''' <summary>
    ''' In Live mode the manual draw button is hidden and the timer interval is drawTime seconds;
    ''' for example, 2.5 gives 2500 ms. The timer runs only when not paused and past the first run.
    ''' Outside Live mode the timer stops and DrawBtn is shown.
    ''' </summary>
    Private Sub ApplyDrawMode()
        If loading Then Return
        Dim liveDrawing As Boolean = My.Settings.Live
        DrawBtn.Visible = Not liveDrawing
        If liveDrawing Then
            TimerDraw.Interval = Convert.ToInt32(My.Settings.drawTime * 1000D)
            TimerDraw.Enabled = True
            If Not paused AndAlso Not firstRun Then
                TimerDraw.Start()
            Else
                TimerDraw.Stop()
            End If
        Else
            TimerDraw.Stop()
        End If
    End Sub

    Private Function CleanupStaleData() As Boolean
        ' Delegates to the persistence helper, passing the data table, the wind readings and the
        ' ignoreBefore cutoff.
        Return persistence.CleanupStaleData(DS1.DT1, Windreading1.wR, ignoreBefore)
    End Function

    Private Function SettingsOpen() As Boolean
        Return settingsFrm IsNot Nothing AndAlso settingsFrm.Visible
    End Function

    Private Function WindsOpen() As Boolean
        Return windsFrm IsNot Nothing AndAlso windsFrm.Visible
    End Function

    ''' <summary>
    ''' The flag keeps the main form's move and resize events from being subscribed twice, which
    ''' would run the repositioning once per subscription.
    ''' </summary>
    Private Sub EnsureSatelliteWindowHandlers()
        If satelliteHandlersRegistered Then Return

        AddHandler LocationChanged, AddressOf RepositionSatelliteWindows
        AddHandler SizeChanged, AddressOf RepositionSatelliteWindows
        satelliteHandlersRegistered = True
    End Sub

    ''' <summary>
    ''' Chains the windows to the right of the main form at its top edge. For example, with the main
    ''' right edge at 800, top at 100 and winds 200 wide, winds go to (800,100) and settings to
    ''' (1000,100). When winds are hidden, settings go to (800,100).
    ''' </summary>
    Private Sub RepositionSatelliteWindows(sender As Object, e As EventArgs)
        If syncingWindowPositions Then Return

        syncingWindowPositions = True
        Try
            Dim nextLeft As Integer = Bounds.Right
            Dim nextTop As Integer = Bounds.Top

            If WindsOpen() Then
                ' The winds window's height is matched to the main form before it is placed.
                LayoutWindsWindow()
                windsFrm.Location = New Point(nextLeft, nextTop)
                nextLeft = windsFrm.Bounds.Right
            End If

            If SettingsOpen() Then
                settingsFrm.Location = New Point(nextLeft, nextTop)
            End If
        Finally
            syncingWindowPositions = False
        End Try
    End Sub

    ''' <summary>
    ''' Dragging the winds window moves the main form so its right edge meets the winds' left edge,
    ''' and settings follow on the winds' right.
    ''' </summary>
    Private Sub WindsFrm_LocationChanged(sender As Object, e As EventArgs)
        If Not WindsOpen() OrElse syncingWindowPositions Then Return

        syncingWindowPositions = True
        Try
            Location = New Point(windsFrm.Left - Width, windsFrm.Top)
            If SettingsOpen() Then settingsFrm.Location = New Point(windsFrm.Bounds.Right, windsFrm.Top)
        Finally
            syncingWindowPositions = False
        End Try
    End Sub

    ''' <summary>
    ''' Dragging settings pulls the chain leftward: winds, if open, go directly left of settings,
    ''' and the main form goes left of them.
    ''' </summary>
    Private Sub SettingsFrm_LocationChanged(sender As Object, e As EventArgs)
        If Not SettingsOpen() OrElse syncingWindowPositions Then Return

        syncingWindowPositions = True
        Try
            If WindsOpen() Then
                windsFrm.Location = New Point(settingsFrm.Left - windsFrm.Width, settingsFrm.Top)
                Location = New Point(windsFrm.Left - Width, settingsFrm.Top)
            Else
                Location = New Point(settingsFrm.Left - Width, settingsFrm.Top)
            End If
        Finally
            syncingWindowPositions = False
        End Try
    End Sub

    ''' <summary>
    ''' Built only once. TwindsBox is moved out of FlowLayoutPanel1 into the new form and filled to
    ''' its size; child index 0 puts it at the front of the z-order.
    ''' </summary>
    Private Sub EnsureWindsWindow()
        If windsFrm IsNot Nothing Then Return

        EnsureSatelliteWindowHandlers()
        windsFrm = New TrackingWindsFrm(Me)
        FlowLayoutPanel1.Controls.Remove(TwindsBox)
        TwindsBox.Dock = DockStyle.Fill
        windsFrm.Controls.Add(TwindsBox)
        windsFrm.Controls.SetChildIndex(TwindsBox, 0)

        AddHandler windsFrm.FormClosing, AddressOf WindsFrm_FormClosing
        AddHandler windsFrm.LocationChanged, AddressOf WindsFrm_LocationChanged
    End Sub

    Private Sub LayoutWindsWindow()
        If windsFrm Is Nothing Then Return
        windsFrm.Height = Me.Height
    End Sub

    Private Sub OpenWindsWindow()
        EnsureWindsWindow()
        My.Settings.WindsShow = True
        My.Settings.TeamWindsVisible = True
        LayoutWindsWindow()
        ' Shown with this form as owner, so it stays above the main form and closes when the owner
        ' closes.
        windsFrm.Show(Me)
        RepositionSatelliteWindows(Me, EventArgs.Empty)
        ' Team wind rows are listed by altitude, highest first.
        TeamWindsBS.Sort = "Alt DESC"
        DressTWindsDGV()
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the same window and its moved controls can be shown again.
    ''' </summary>
    Friend Sub CloseWindsWindow()
        If Not WindsOpen() Then Return
        My.Settings.WindsShow = False
        My.Settings.TeamWindsVisible = False
        windsFrm.Hide()
        RepositionSatelliteWindows(Me, EventArgs.Empty)
    End Sub

    Private Sub WindsFrm_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' A user close is cancelled and turned into a hide. A real close goes through only when
        ' DisposeWindsWindow allows it or the owner is closing.
        If allowWindsClose OrElse e.CloseReason = CloseReason.FormOwnerClosing Then Return

        e.Cancel = True
        CloseWindsWindow()
        ' While loading, the toggle button is left as it is.
        If Not loading Then WindsOnOff_btn.Checked = False
    End Sub

    Private Sub DisposeWindsWindow()
        If windsFrm Is Nothing Then Return

        ' Handlers are removed first, so closing is not cancelled and no final location change
        ' moves the main form.
        RemoveHandler windsFrm.FormClosing, AddressOf WindsFrm_FormClosing
        RemoveHandler windsFrm.LocationChanged, AddressOf WindsFrm_LocationChanged
        If Not windsFrm.IsDisposed Then
            allowWindsClose = True
            windsFrm.Close()
            windsFrm.Dispose()
        End If
        windsFrm = Nothing
        allowWindsClose = False
    End Sub

    ''' <summary>
    ''' Adds up the row-style heights of rows that have a style. For example, three rows of 24.5
    ''' give 73.5, rounded up to 74.
    ''' </summary>
    Private Function GetSettingsTableHeight() As Integer
        Dim totalHeight As Single = 0
        Dim lastRowIndex = Math.Min(T_Settings.RowCount, T_Settings.RowStyles.Count) - 1
        For rowIndex As Integer = 0 To lastRowIndex
            totalHeight += T_Settings.RowStyles(rowIndex).Height
        Next
        Return CInt(Math.Ceiling(totalHeight))
    End Function

    Private Function MeasureSettingsGroupHeight(tableHeight As Integer) As Integer
        ' Group height = chrome height + table offset + table height + a 4 px bottom margin.
        Return SettingsGroupChromeHeight + T_Settings.Top + tableHeight + 4
    End Function

    Private Function GetSettingsPanelLayoutWidth() As Integer
        Return SettingsPanelContentWidth
    End Function

    Private Sub ConfigureSettingsFormChrome()
        settingsFrm.Padding = New Padding(3, 3, 3, 3)
        settingsFrm.MinimumSize = New Size(SettingsFormOuterWidth, 0)
        ' Width is fixed; height may range from 0 to 1200.
        settingsFrm.MaximumSize = New Size(SettingsFormOuterWidth, 1200)
    End Sub

    Private Sub ApplySettingsFormSize(formHeight As Integer, settingsGroupHeight As Integer, tableHeight As Integer)
        ' The minimum height is reset to 0 first so the client size can shrink; it is locked to
        ' the resulting height at the end.
        settingsFrm.MinimumSize = New Size(SettingsFormOuterWidth, 0)
        settingsFrm.ClientSize = New Size(SettingsFormClientWidth, formHeight)

        Dim panelWidth As Integer = SettingsPanelContentWidth
        SettingsP.Size = New Size(panelWidth, settingsGroupHeight)
        ' 233 − 8 = 225 px at x = 4, which leaves a 4 px gap on each side inside the group.
        T_Settings.Size = New Size(panelWidth - 8, tableHeight)
        T_Settings.Location = New Point(4, T_Settings.Top)

        If StreamPanelVisible() Then
            StreamP.Size = New Size(panelWidth, StreamPanelClientHeight)
        End If

        settingsFrm.MinimumSize = New Size(SettingsFormOuterWidth, settingsFrm.Height)
    End Sub

    Private Sub EnsureSettingsWindow()
        ' Skipped in the designer and after the first build.
        If DesignMode OrElse settingsFrm IsNot Nothing Then Return

        EnsureSatelliteWindowHandlers()
        settingsFrm = New TrackingSettingsFrm(Me)
        ConfigureSettingsFormChrome()

        ' FlowLayoutPanel3 is removed from the main layout, and its panels are moved into the
        ' settings form. Settings dock at the top; the stream panel and GroupBox2 dock at the
        ' bottom and start hidden.
        FlowLayoutPanel1.Controls.Remove(FlowLayoutPanel3)
        FlowLayoutPanel3.Controls.Remove(SettingsP)
        FlowLayoutPanel3.Controls.Remove(StreamP)
        FlowLayoutPanel3.Controls.Remove(GroupBox2)
        SettingsP.Dock = DockStyle.Top
        SettingsP.AutoSize = False
        SettingsP.Margin = Padding.Empty
        T_Settings.Dock = DockStyle.None
        T_Settings.AutoSize = False
        T_Settings.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        T_Settings.Location = New Point(4, 15)
        StreamP.Dock = DockStyle.Bottom
        StreamP.AutoSize = False
        StreamP.Visible = False
        StreamP.Margin = Padding.Empty
        StreamP.Padding = New Padding(StreamGroupContentPadding)
        T_Stream.Dock = DockStyle.Fill
        T_Stream.Visible = True
        settingsFrm.Controls.Add(SettingsP)
        settingsFrm.Controls.Add(StreamP)
        settingsFrm.Controls.Add(GroupBox2)
        GroupBox2.Dock = DockStyle.Bottom
        GroupBox2.Visible = False
        ' Index 0 puts SettingsP first in the z-order, which decides docking order against the
        ' bottom-docked panels.
        settingsFrm.Controls.SetChildIndex(SettingsP, 0)

        AddHandler settingsFrm.FormClosing, AddressOf SettingsFrm_FormClosing
        AddHandler settingsFrm.Shown, AddressOf SettingsFrm_Shown
        AddHandler settingsFrm.LocationChanged, AddressOf SettingsFrm_LocationChanged

    End Sub

    ''' <summary>
    ''' Layout is deferred until the window is first shown, then the chain is repositioned to
    ''' include it.
    ''' </summary>
    Private Sub SettingsFrm_Shown(sender As Object, e As EventArgs)
        LayoutSettingsWindow()
        RepositionSatelliteWindows(Me, EventArgs.Empty)
    End Sub

End Class
