' Sets up and tears down the tracking form and manages its settings window. Load restores the
' window position, the persisted team list, the tracking data and the wind, prepares the track
' files, and only then clears loading and starts the download timer. Form_Closing stops the timers
' and the worker before saving. While the form lives, the settings window is hidden rather than
' closed: its FormClosing handler cancels a user close unless allowSettingsClose is set, which
' DisposeSettingsWindow sets.
Option Explicit On

Imports System.Globalization
Imports System.Threading

Imports oziTarget

Partial Public Class TrackingFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Client height is the measured group plus padding, plus the stream panel and GroupBox2 with a
    ''' 4 px gap when they are visible, capped at 1200; for example 900 plus a 400 stream panel is
    ''' capped at 1200. settingsLayoutInProgress blocks re-entry, and the Finally clears it even if
    ''' sizing throws.
    ''' </summary>
    Private Sub LayoutSettingsWindow()
        If settingsFrm Is Nothing OrElse settingsLayoutInProgress Then Return

        settingsLayoutInProgress = True
        Try
            SetPilotListHeight()

            Dim tableHeight As Integer = GetSettingsTableHeight()
            Dim groupHeight As Integer = MeasureSettingsGroupHeight(tableHeight)
            Dim desiredClientHeight As Integer = groupHeight + settingsFrm.Padding.Vertical

            If StreamPanelVisible() Then
                desiredClientHeight += StreamPanelClientHeight
            End If

            If GroupBox2.Visible Then
                desiredClientHeight += GroupBox2.Height + 4
            End If

            'theoretisch screen berücksichtigen, aber grösser als 1200 bringt nichts
            desiredClientHeight = Math.Min(desiredClientHeight, 1200)

            ApplySettingsFormSize(desiredClientHeight, groupHeight, tableHeight)
            settingsFrm.PerformLayout()

        Finally
            settingsLayoutInProgress = False
        End Try
    End Sub

    Private Sub OpenSettingsWindow()
        EnsureSettingsWindow()

        Label18.Text = "Server: " & My.Settings.TrackingServer
        ' Every state of each colour button gets the same colour, so the button stays a plain
        ' swatch on hover and on press.
        Dim tempCol As Color = Color.FromArgb(My.Settings.BrgColour)
        projectedTrackColour_btn.BackColor = tempCol
        projectedTrackColour_btn.ForeColor = tempCol
        projectedTrackColour_btn.FlatAppearance.MouseDownBackColor = tempCol
        projectedTrackColour_btn.FlatAppearance.MouseOverBackColor = tempCol

        tempCol = Color.FromArgb(My.Settings.CrewColour)
        crewColour_Btn.BackColor = tempCol
        crewColour_Btn.ForeColor = tempCol
        crewColour_Btn.FlatAppearance.MouseDownBackColor = tempCol
        crewColour_Btn.FlatAppearance.MouseOverBackColor = tempCol

        ' The layout runs before Show, so the window first appears at its final size.
        LayoutSettingsWindow()
        settingsFrm.Show(Me)
        RepositionSatelliteWindows(Me, EventArgs.Empty)
    End Sub

    Friend Sub CloseSettingsWindow()
        If SettingsOpen() Then
            ' Closing settings always leaves tracking unpaused, with the indicator orange.
            If paused Then
                PauseB.Checked = False
                R.BackColor = System.Drawing.Color.Orange
                paused = False
            End If

            EditCB.Checked = False
            moveCB.Checked = False
            StreamP.Visible = False
            GroupBox2.Visible = False
            ' Positions and settings are saved before the window hides, so edits survive even if
            ' the app later ends abnormally.
            savePositions()
            My.Settings.Save()

            settingsFrm.Hide()
            RepositionSatelliteWindows(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub SettingsFrm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' A close caused by the owner form closing is let through, so shutdown is not blocked.
        If Not allowSettingsClose AndAlso e.CloseReason <> CloseReason.FormOwnerClosing Then
            e.Cancel = True
            CloseSettingsWindow()
        End If
    End Sub

    Private Sub DisposeSettingsWindow()
        If settingsFrm Is Nothing Then Return

        ' The handlers are detached first, so Close and Dispose raise nothing back into this form.
        RemoveHandler settingsFrm.FormClosing, AddressOf SettingsFrm_FormClosing
        RemoveHandler settingsFrm.Shown, AddressOf SettingsFrm_Shown
        RemoveHandler settingsFrm.LocationChanged, AddressOf SettingsFrm_LocationChanged
        If Not settingsFrm.IsDisposed Then
            allowSettingsClose = True
            settingsFrm.Close()
            settingsFrm.Dispose()
        End If

        settingsFrm = Nothing
        allowSettingsClose = False
    End Sub

    Private Sub TrackingFrm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Sets the UI thread culture to English, which fixes the number format used by the
        ' culture-dependent parsing and formatting on this thread.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("En", True)

        Me.Location = New Point(CType(reposition(My.Settings.Location), Size))

        ' Off-screen positions are centred. With winW 1920 and a width of 400, an X of 1700
        ' exceeds 1520 and becomes 760.
        If Me.Location.X < 0 Or Me.Location.X > winW - Me.Width Then
            Me.Location = New Point(CInt(winW / 2 - Me.Width / 2), Me.Location.Y)
        End If

        If Me.Location.Y < 0 Or Me.Location.Y > winH - Me.Height Then
            Me.Location = New Point(Me.Location.X, CInt(winH / 2 - Me.Height / 2))
        End If

        Me.TopMost = True

        ' The "Tracking" key marks this form as open; Form_Closing removes it.
        If Not hsh.ContainsKey("Tracking") Then hsh.Add("Tracking", "Open")
        My.Settings.testing = False

        VersionLBL.Text = "Version " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        'stream server hardcoded
        myID_Lbl.Text = "Your Tracking ID is: " & OTL_Id

        ' A saved team list or saved last pilot means setup was done before, so the first-run
        ' prompt is skipped.
        If persistence.LoadTeamList(Plist).LoadedFromFile OrElse persistence.LoadLastPilot().IsSet Then
            firstRun = False
        End If
        persistence.LoadTrackingDataSet(Me.DS1)
        persistence.LoadTrackingWind(Windreading1)

        TrackedDGV.DataSource = Plist
        TrackedDGV.Refresh()
        TrackedDGV.ClearSelection()
        SetWPTview()
        UpdateViewButtons()
        MakeButtons()
        RemoveWpts()

        ' Both settings are seconds, so a DLtime of 5 gives a 5000 ms interval.
        TimerDownload.Interval = My.Settings.DLtime * 1000
        TimerDraw.Interval = My.Settings.drawTime * 1000
        TeamwindsDisplay()
        'stream server hardcoded
        CrewID = common.EncodeID(OTL_Id, True)

        ' The cutoff is the current time minus IgnoreHours, in UTC; it must be set before
        ' SetFiles, which compares file write times with it.
        ignoreBefore = Now.AddHours(-My.Settings.IgnoreHours).ToUniversalTime
        CleanupStaleData()
        SetFiles()

        If firstRun Then
            ErrorMsg.Text = "Select a pilot from the list to start tracking"
            ErrorMsg.BackColor = Color.NavajoWhite
        End If

        EditCB.Checked = False
        My.Settings.Slide = False
        My.Settings.Move = False

        setfields()
        ' The list is cleared once here, so the nested panels' labels add to the ones before them.
        Main._list.Clear()
        GetChilds(MainFLP)

        'initial loading of data facillitates slow internet connection.
        loading = False
        ' The paused state follows the pause button as it was restored.
        paused = PauseB.Checked
        If paused Then
            R.BackColor = Color.Red
        Else
            R.BackColor = Color.Orange
        End If

        If My.Settings.WindsShow Then OpenWindsWindow()
        ApplyDrawMode()
        ' The download timer starts last, after loading is cleared, so its first tick passes the
        ' loading test.
        TimerDownload.Enabled = True
        TimerDownload.Start()

    End Sub

    Private Sub TrackingFrm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ActivateSavedPilotIfNeeded()
    End Sub

    Private Sub TrackingFrm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ActivateSavedPilotIfNeeded()
            ResumeDownloadIfHidden()
        End If
    End Sub

    ''' <summary>
    ''' Timers stop and the worker is asked to cancel before saving. Setting paused makes any tick
    ''' already queued exit early.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        DisposeWindsWindow()
        DisposeSettingsWindow()

        TimerDownload.Stop()
        TimerDraw.Stop()
        BackgroundGetData.CancelAsync()

        paused = True
        R.BackColor = Color.Red
        hsh.Remove("Tracking")
        My.Settings.Save()
        Try
            If Not String.IsNullOrEmpty(iPilot.PID) Then
                persistence.SaveLastPilot(pilot, pilotName)
            End If

            persistence.SaveAll(Plist, Me.DS1, Windreading1)

            ' Without OEfound the track hiding is skipped; the saves above have already run.
            If Not OEfound Then Exit Try
            oziHideTrack(trk1)
            oziHideTrack(trk2)
            ClearPointFile(1)
            ClearPointFile(2)
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' A trackDisplay value other than the three listed leaves the current image unchanged.
    ''' </summary>
    Private Sub UpdateViewButtons()

        Select Case My.Settings.trackDisplay
            Case "None"
                Me.displayOptions_Btn.Image = My.Resources.trkNone
            Case "Name"
                Me.displayOptions_Btn.Image = My.Resources.Tracking_name
            Case "Dot"
                Me.displayOptions_Btn.Image = My.Resources.Tracking_dot
        End Select

        If My.Settings.projectTrk Then trackProj_Btn.BackColor = System.Drawing.Color.SteelBlue Else trackProj_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        If My.Settings.trackShow Then showTrack_Btn.BackColor = System.Drawing.Color.SteelBlue Else showTrack_Btn.BackColor = System.Drawing.Color.LightSteelBlue
    End Sub

    Private Sub RemoveWpts()
        ' Deletes the waypoint named after each pilot; nothing happens without OEfound, with an
        ' empty list, or on first run.
        If Not OEfound OrElse Plist.Rows.Count < 1 OrElse firstRun Then Exit Sub

        For Each item As DS1.teamDTRow In Plist

            oziDeleteWpByName(item.Item("pilot"))

        Next

    End Sub
End Class
