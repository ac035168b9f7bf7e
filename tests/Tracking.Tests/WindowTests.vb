Imports Tracking

''' <summary>
''' Tests of the form's extra windows and panels, each driving the controls directly and then
''' checking what is visible and what S holds.
''' </summary>
Public Class WindowTests
    Inherits ChosenPilotTest

    <Fact>
    Public Sub WaypointPanelsFollowTheWaypointDataToggle()
        OpenForm()
        Dim panels As Control() = {Form.T_WpName, Form.T_WpBrg, Form.T_WpDtg, Form.T_WpETE}
        ' Unchecking first and then checking exercises both directions of the toggle, whatever
        ' state the form opened in.
        Form.wptData_btn.Checked = False
        Assert.DoesNotContain(panels, Function(p) p.Visible)
        Assert.False(S.ShowWptData)
        Form.wptData_btn.Checked = True
        Assert.All(panels, Sub(p) Assert.True(p.Visible))
        Assert.True(S.ShowWptData)
    End Sub

    <Fact>
    Public Sub WindsWindowFillsFromFlightWindsAndExportsToTheHost()
        TrackAnna(Sub() Form.WindsOnOff_btn.Checked = True)
        Assert.True(Form.TwindsBox.FindForm().Visible)
        ' Rows are compared in grid order as alt/dir/spd strings, so 1500/250/12 must come before
        ' 900/200/20.
        Assert.Equal({"1500/250/12", "900/200/20"}, Form.TwindsDGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("D_alt").Value & "/" & r.Cells("D_dir").Value & "/" & r.Cells("D_spd").Value))
        Form.WindsExportBtn.PerformClick()
        Assert.Equal({"1500/250/12", "900/200/20"}, oziTarget.Main.wr.Rows.Cast(Of DataRow).Select(Function(r) r("Alt") & "/" & r("Dir") & "/" & r("Spd")))
        Assert.Equal("Anna", oziTarget.Main.wrs.Rows(0)("Id"))
        Assert.True(CType(oziTarget.Main.hsh("Winds"), Form).Visible)
    End Sub

    <Fact>
    Public Sub WindsOpenInAWindowReopenedAfterClosing()
        ' The first form is closed before a second opens, so this checks that the winds window can
        ' still be shown after the form that first held it is gone.
        OpenForm().Close()
        OpenForm()
        Form.WindsOnOff_btn.Checked = True
        Assert.True(Form.TwindsBox.FindForm().Visible)
    End Sub

    <Fact>
    Public Sub SettingsWindowOpensBesideTheMainWindowAndSavesOnClose()
        OpenForm()
        Form.settingsBtn.PerformClick()
        Dim settings = Form.SettingsP.FindForm()
        ' Pump polls for up to 2000 ms until the window is visible and its left edge meets the
        ' main window's right edge.
        Assert.True(Pump(Function() settings.Visible AndAlso settings.Left = Form.Right, 2000))
        Assert.Equal(Form.Top, settings.Top)
        Form.moveCB.Checked = True
        ' The child index changes without a drag, and the later range check reads the order that
        ' was saved on close.
        Form.MainFLP.Controls.SetChildIndex(Form.T_Spd, 2) ' as a drop on T_Alt does
        Form.closeSettings2_btn.PerformClick()
        ' Or evaluates all three values, so any one still true fails the test.
        Assert.False(settings.Visible Or Form.moveCB.Checked Or S.Move)
        Dim order = S.FormOrder.Cast(Of String).ToList()
        ' The range 0 to T_Alt's index minus one fails if T_Spd is missing (IndexOf gives -1) or
        ' if it sits after T_Alt.
        Assert.InRange(order.IndexOf("T_Spd"), 0, order.IndexOf("T_Alt") - 1)
    End Sub

    <Fact>
    Public Sub StreamPanelShowsTheRequestTheAnswerAndAFailedDownload()
        TrackAnna()
        Form.settingsBtn.PerformClick()
        Form.ShowData2_Btn.PerformClick()
        Assert.True(Form.StreamP.Visible)
        Assert.Equal("GET /v1/trackpoints?p1=PIL01", Form.RTB.Lines(0))
        Assert.Contains("""lat"":""46.612""", Form.RTB.Text)
        Server.Stop()
        ' Pausing and resuming while the server is stopped; Pump then waits up to its default 8000
        ' ms for the failure text.
        Form.PauseB.Checked = True : Form.PauseB.Checked = False
        Assert.True(Pump(Function() Form.RTB.Text.Contains("Download failed: ")))
        ' The earlier answer must be gone after the failure, not left above the error text.
        Assert.DoesNotContain("46.612", Form.RTB.Text)
    End Sub

    Public Overrides Sub Dispose()
        ' The winds window is held in oziTarget.Main.hsh rather than by the form, so it is closed
        ' here before the base cleanup.
        Dim winds = TryCast(oziTarget.Main.hsh("Winds"), Form)
        If winds IsNot Nothing Then winds.Close()
        MyBase.Dispose()
    End Sub

End Class
