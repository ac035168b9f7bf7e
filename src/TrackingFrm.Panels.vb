' Manages the tracking form's data panels: it recolours the value labels, remembers the panel
' order, and centres the map or deletes a waypoint through OziDotNet. Label colours are saved to
' the settings c1..c7 and c1f..c7f, and Reset_Btn writes default values into the same settings.
' When Move mode is on, a MouseDown on a panel starts a drag inside MainFLP, and the drop changes
' the panel's child index. savePositions saves the resulting order to FormOrder, which setfields
' reads back in later. The drag handlers share dragcursor and dragtype, so childs_MouseDown must
' run before GiveFeedback, DragEnter and DragDrop.
Imports oziTarget
Imports OTGeo

Partial Public Class TrackingFrm
    Inherits Form

    ''' <summary>
    ''' Holds one pilot's display options as public fields with no behaviour.
    ''' </summary>
    Public Class PilotInfo
        Public id As Integer
        Public PID As String
        Public pilot As String
        Public PC As Boolean
        Public retrieve As Boolean
        Public trk As Boolean
        Public width As Integer
        Public button As Boolean
        Public colour As String
        Public bgcolour As String
        Public fgcolour As String
        Public size As Integer
        Public key As String
    End Class
    ''' <summary>
    ''' Keeps every value as text, so callers convert it where they use it; the map-centring
    ''' handlers below turn lat/lon strings into Double with CType.
    ''' </summary>
    Public Class ResultData
        Public TimeStampUTC As String
        Public Pilot As String
        Public tp As String
        Public id As String
        Public lon As String
        Public lat As String
        Public alt As String
        Public spd As String
        Public dir As String
        Public wp As String
        Public wlon As String
        Public wlat As String
        Public wdtg As String
        Public wbrg As String
        Public wete As String
        Public fwalt As String
        Public fwdir As String
        Public fwspd As String
    End Class
    ''' <summary>
    ''' Records the outcome of one download; RateLimited and TimedOut mark those two failure kinds
    ''' apart from a general ErrorMessage.
    ''' </summary>
    Private Class TrackingDownloadResult
        Public Success As Boolean
        Public HttpStatusCode As Integer
        Public Body As String
        Public ErrorMessage As String
        Public RateLimited As Boolean
        Public TimedOut As Boolean
    End Class

#Region "Labels"

    ''' <summary>
    ''' Lets the user recolour a value label when Slide mode is on; with Slide off it only clears
    ''' the highlight and returns.
    ''' </summary>
    Private Sub DataLabel_Click(sender As Object, e As EventArgs) Handles BRG_Data.Click, WPT_Data.Click, SPD_data.Click, HDG_data.Click, ALT_data.Click, ETE_data.Click, DTG_data.Click
        ' clearborders runs on both paths, so at most one container is highlighted at a time.
        If My.Settings.Slide = False Then clearborders() : Exit Sub
        clearborders()
        modifyme = sender
        indexNo = sender
        cPicker.BackColor = CType(sender, Control).BackColor
        Dim customColours = New List(Of Integer)
        ' The seven current colours seed the dialog's custom palette; with the defaults, PaleGreen
        ' appears three times and NavajoWhite twice, so Distinct leaves four entries.
        customColours.Add(Maths.ColourToRGB(ALT_data.BackColor.ToArgb))
        customColours.Add(Maths.ColourToRGB(HDG_data.BackColor.ToArgb))
        customColours.Add(Maths.ColourToRGB(SPD_data.BackColor.ToArgb))
        customColours.Add(Maths.ColourToRGB(WPT_Data.BackColor.ToArgb))
        customColours.Add(Maths.ColourToRGB(BRG_Data.BackColor.ToArgb))
        customColours.Add(Maths.ColourToRGB(DTG_data.BackColor.ToArgb))
        customColours.Add(Maths.ColourToRGB(ETE_data.BackColor.ToArgb))
        Dim distinctData() As Integer = customColours.Distinct.ToArray
        Dim cd As ColorDialog = New ColorDialog() With {
            .Color = sender.BackColor(),
            .AnyColor = False,
            .FullOpen = False,
            .CustomColors = distinctData
        }
        ' On Cancel the colour stays as it was, but the settings below are still rewritten and the
        ' highlight is still applied.
        If cd.ShowDialog() = DialogResult.OK Then
            sender.BackColor = cd.Color
            ' The foreground is derived again from the new background, so the label text stays
            ' readable.
            sender.forecolor = Geo.GetContrastingColor(sender.backcolor)
        End If
        ' Any exception while storing the settings is swallowed, and the highlight step below
        ' still runs.
        Try
            CType(modifyme, Control).BackColor = CType(sender, Control).BackColor
            CType(modifyme, Control).ForeColor = CType(sender, Control).ForeColor

            ' Slots 1 to 7 follow the order ALT, HDG, SPD, WPT, BRG, DTG, ETE, which is the same
            ' order Reset_Btn uses for its defaults.
            My.Settings.c1 = ALT_data.BackColor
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
        ' The GetType checks match exact types only, so a TableLayoutPanel parent reaches only the
        ' last branch, where a Panel cast works because TableLayoutPanel derives from Panel.
        If sender.Parent.GetType Is GetType(FlowLayoutPanel) Then CType(sender.parent, FlowLayoutPanel).BorderStyle = BorderStyle.FixedSingle
        If sender.Parent.GetType Is GetType(Panel) Then
            Dim parentPanel As Panel = CType(sender.parent, Panel)
            parentPanel.BorderStyle = BorderStyle.FixedSingle
            parentPanel.BackColor = System.Drawing.Color.Black
        End If
        If sender.Parent.GetType Is GetType(TableLayoutPanel) Then CType(sender.parent, Panel).BackColor = System.Drawing.Color.Black
    End Sub
    ''' <summary>
    ''' Undoes DataLabel_Click's highlight. TypeOf also matches types derived from Panel, so every
    ''' panel-like child of MainFLP gets SystemColors.Control again.
    ''' </summary>
    Private Sub clearborders()
        For Each c As Control In Me.MainFLP.Controls
            If TypeOf c Is Panel Then
                c.BackColor = SystemColors.Control
            End If
        Next
        T_Alt.BorderStyle = BorderStyle.None
        T_Spd.BorderStyle = BorderStyle.None
        T_Hdg.BorderStyle = BorderStyle.None
        T_WpBrg.BorderStyle = BorderStyle.None
        T_WpName.BorderStyle = BorderStyle.None
        T_WpETE.BorderStyle = BorderStyle.None
        T_WpDtg.BorderStyle = BorderStyle.None
    End Sub

#End Region

    ''' <summary>
    ''' Puts the data panels back in their default order at child indexes 2 to 15, and writes the
    ''' default colours into settings only; indexes 0 and 1 are left as they are.
    ''' </summary>
    Private Sub Reset_Btn_Click(sender As Object, e As EventArgs) Handles Reset_Btn.Click
        MainFLP.Controls.SetChildIndex(T_Alt, 2)
        MainFLP.Controls.SetChildIndex(T_Hdg, 3)
        MainFLP.Controls.SetChildIndex(T_Spd, 4)
        MainFLP.Controls.SetChildIndex(T_WpName, 5)
        MainFLP.Controls.SetChildIndex(T_WpBrg, 6)
        MainFLP.Controls.SetChildIndex(T_WpDtg, 7)
        MainFLP.Controls.SetChildIndex(T_WpETE, 8)
        MainFLP.Controls.SetChildIndex(wptData_btn, 9)
        MainFLP.Controls.SetChildIndex(WindsOnOff_btn, 10)
        MainFLP.Controls.SetChildIndex(T_Buttons, 11)
        MainFLP.Controls.SetChildIndex(LiveBtn, 12)
        MainFLP.Controls.SetChildIndex(DrawBtn, 13)
        MainFLP.Controls.SetChildIndex(HideBtn, 14)
        MainFLP.Controls.SetChildIndex(R, 15)

        My.Settings.c1 = Color.SandyBrown
        My.Settings.c2 = Color.NavajoWhite
        My.Settings.c3 = Color.NavajoWhite
        My.Settings.c4 = Color.PaleGreen
        My.Settings.c5 = Color.PaleGreen
        My.Settings.c6 = Color.PaleGreen
        My.Settings.c7 = Color.Thistle

        ' Each default foreground is derived from its own background, just as a manual colour pick
        ' does it.
        My.Settings.c1f = Geo.GetContrastingColor(My.Settings.c1)
        My.Settings.c2f = Geo.GetContrastingColor(My.Settings.c2)
        My.Settings.c3f = Geo.GetContrastingColor(My.Settings.c3)
        My.Settings.c4f = Geo.GetContrastingColor(My.Settings.c4)
        My.Settings.c5f = Geo.GetContrastingColor(My.Settings.c5)
        My.Settings.c6f = Geo.GetContrastingColor(My.Settings.c6)
        My.Settings.c7f = Geo.GetContrastingColor(My.Settings.c7)
    End Sub
    Private Sub CrewDotSize_ValueChanged(sender As Object, e As EventArgs) Handles CrewDotSize.ValueChanged
        ' ProcessCrewDot reads the setting, which the binding writes only after this handler.
        If Not loading Then My.Settings.CrewDotSize = CrewDotSize.Value
        ' The crew's drawnlist entry is set to -1 only if the key already exists, and this happens
        ' before the dot is processed and drawn again.
        If drawnlist.ContainsKey(CrewID) Then drawnlist(CrewID) = -1
        ProcessCrewDot()
        DrawCrew()
    End Sub
    ''' <summary>
    ''' Runs only when Main.OEfound is set and the last pilot has a waypoint name; wlat and wlon
    ''' must be numeric text, or CType throws.
    ''' </summary>
    Private Sub locateWPT_Btn_Click(sender As Object, e As EventArgs) Handles locateWPT_Btn.Click
        If Main.OEfound = True Then
            If lastPilot.wp <> "" Then
                OziDotNet.oziCenterMapAtPosition(CType(lastPilot.wlat, Double), CType(lastPilot.wlon, Double))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the map waypoint whose name equals iPilot.pilot; an empty or missing name does
    ''' nothing.
    ''' </summary>
    Private Sub clearWPT_Btn_Click(sender As Object, e As EventArgs) Handles clearWPT_Btn.Click
        If Main.OEfound = True Then
            Dim wptName = iPilot.pilot
            If String.IsNullOrEmpty(wptName) = False Then
                OziDotNet.oziDeleteWpByName(wptName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both coordinates must be non-empty before they are converted and the map is centred on them.
    ''' </summary>
    Private Sub Center_Btn_Click(sender As Object, e As EventArgs) Handles Center_Btn.Click
        If Main.OEfound = True Then
            If String.IsNullOrEmpty(lastPilot.lat) = False AndAlso String.IsNullOrEmpty(lastPilot.lon) = False Then
                OziDotNet.oziCenterMapAtPosition(CType(lastPilot.lat, Double), CType(lastPilot.lon, Double))
            End If
        End If
    End Sub

#Region "Panel Movements"

    ''' <summary>
    ''' Move and Slide are mutually exclusive: turning Move on disables Slide and unchecks EditCB,
    ''' and turning it off saves the current panel order.
    ''' </summary>
    Private Sub moveCB_CheckedChanged(sender As Object, e As EventArgs) Handles moveCB.CheckedChanged
        If sender.checked Then
            My.Settings.Move = True
            My.Settings.Slide = False
            EditCB.Checked = False
        Else
            My.Settings.Move = False
            savePositions()
        End If
    End Sub
    ''' <summary>
    ''' Both buttons toggle the settings window, based on whether it is currently open.
    ''' </summary>
    Private Sub SettingsBtn_Click(sender As Object, e As EventArgs) Handles settingsBtn.Click, closeSettings2_btn.Click
        If SettingsOpen() Then
            CloseSettingsWindow()
        Else
            OpenSettingsWindow()
        End If
    End Sub
    ''' <summary>
    ''' Lays out the winds window and repositions the satellite windows, but only while the winds
    ''' window is open.
    ''' </summary>
    Sub TeamwindsDisplay()
        If WindsOpen() Then
            LayoutWindsWindow()
            RepositionSatelliteWindows(Me, EventArgs.Empty)
        End If

    End Sub
    Private Sub FlightwindsDGVPosition()
        If WindsOpen() Then
            Dim rowDiff As Integer = TwindsDGV.Rows.Count - TWDGVCount
        End If
    End Sub
    ''' <summary>
    ''' Records the scroll position and row count, and estimates how many rows fit: with height 204,
    ''' header 24 and row 22, that is (200 - 24) / 22 = 8.
    ''' </summary>
    Private Sub TwindsDGV_Scroll(sender As Object, e As ScrollEventArgs) Handles TwindsDGV.Scroll
        TWDGVPos = TwindsDGV.FirstDisplayedScrollingRowIndex
        TWDGVCount = TwindsDGV.Rows.Count
        ' Requiring more than one row ensures Rows(0) exists before its height is read.
        If TwindsDGV.Rows.Count > 1 Then
            Dim bheight As Double = TwindsDGV.Height - 4
            Dim hedHt As Double = TwindsDGV.ColumnHeadersHeight
            Dim rowHt As Double = TwindsDGV.Rows.Item(0).Height
            TWDGVRows = CInt((bheight - hedHt) / rowHt)
        End If
    End Sub

    ''' <summary>
    ''' While the pointer is over the grid, TWDGVPause is set and the title shows the paused state;
    ''' MouseLeave clears both.
    ''' </summary>
    Private Sub TwindsDGV_MouseEnter(sender As Object, e As EventArgs) Handles TwindsDGV.MouseEnter
        TwindsBox.Text = "Winds - Paused"
        TWDGVPause = True
    End Sub
    Private Sub TwindsDGV_MouseLeave(sender As Object, e As EventArgs) Handles TwindsDGV.MouseLeave
        TwindsBox.Text = "Winds"
        TWDGVPause = False
    End Sub
    ''' <summary>
    ''' Exports OziExplorer's waypoints to a temporary file and collects the second comma-separated
    ''' field of each line into wptList, which is cleared first.
    ''' </summary>
    Private Sub WaypointnameSet()
        Dim ot = Main.appData & "tempWPT.wpt"
        OziDotNet.oziSaveWPfile(ot)
        wptList.Clear()
        Using tfp As New Microsoft.VisualBasic.FileIO.TextFieldParser(ot)
            tfp.TextFieldType = FileIO.FieldType.Delimited
            tfp.SetDelimiters(",")
            Dim lineIndex As Integer = 0
            While Not tfp.EndOfData
                lineIndex += 1
                Dim fields As String() = tfp.ReadFields
                ' The first four lines are skipped as the file header.
                If lineIndex > 4 Then
                    Dim fieldIndex As Integer = 0
                    For Each field As String In fields
                        fieldIndex += 1
                        If fieldIndex = 2 Then wptList.Add(field)
                        ' Stops reading the line at the eleventh field, since only field 2 is
                        ' kept.
                        If fieldIndex = 11 Then Exit For
                    Next
                End If
            End While
        End Using
        Dim maxValue As Integer = 0
        For Each s In wptList
            Dim value As Integer
            If Integer.TryParse(s, value) Then
                If value > maxValue Then
                    maxValue = value
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns how old a timestamp is compared with local now; unparseable text gives a zero
    ''' TimeSpan.
    ''' </summary>
    Private Function DeltaTimeCalc(ts As String) As TimeSpan
        Dim parsed As DateTime = DateTime.MinValue
        If Not DateTime.TryParse(ts, parsed) Then
            Return New TimeSpan
        Else
            Dim pointTime = CDate(ts)
            ' A string without a zone parses as Unspecified, and ToLocalTime treats that as UTC:
            ' at UTC+2, "10:00:00" becomes 12:00, so at 12:05 the result is 5 minutes.
            pointTime = pointTime.ToLocalTime
            Return Now - pointTime
        End If
    End Function
#End Region
#Region "Slide Panels"

    ''' <summary>
    ''' In Move mode, a control placed directly in MainFLP is dragged itself; for a label inside a
    ''' panel, its parent panel is dragged instead.
    ''' </summary>
    Private Sub childs_MouseDown(sender As Object, e As MouseEventArgs)
        If My.Settings.Move = True Then
            Dim draggedTest As Control
            If sender.parent Is MainFLP Then
                draggedTest = CType(sender, Control)
            Else
                draggedTest = CType(sender.parent, Control)
            End If
            Using b As New Bitmap(draggedTest.Width, draggedTest.Height)
                draggedTest.DrawToBitmap(b, New Rectangle(Point.Empty, draggedTest.Size))
                ' A snapshot of the dragged control becomes the cursor, which FLP_GiveFeedback
                ' shows throughout the drag.
                dragcursor = New Cursor(b.GetHicon)
            End Using
            ' dragtype is stored so DragEnter and DragDrop can get the data back under the same
            ' type key.
            dragtype = draggedTest.GetType
            MainFLP.DoDragDrop(draggedTest, DragDropEffects.Move)
            ' DoDragDrop returns only when the drag has ended, so the cursor is no longer in use
            ' here.
            dragcursor.Dispose()
        End If
    End Sub
    Private Sub FLP_GiveFeedback(ByVal sender As Object, ByVal e As GiveFeedbackEventArgs) Handles MainFLP.GiveFeedback
        e.UseDefaultCursors = False
        Cursor.Current = dragcursor
    End Sub
    ''' <summary>
    ''' The drop is accepted only when Move is the exact allowed effect and data of the stored type
    ''' is present.
    ''' </summary>
    Private Sub FLP_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles MainFLP.DragEnter
        If e.AllowedEffect = DragDropEffects.Move AndAlso e.Data.GetDataPresent(dragtype) Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub
    ''' <summary>
    ''' The dragged control takes the child index of the control under the pointer, which shifts the
    ''' others; a drop on empty space changes nothing.
    ''' </summary>
    Private Sub FLP_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles MainFLP.DragDrop
        If sender Is MainFLP Then
            Dim draggedTest = CType(e.Data.GetData(dragtype), Control)
            Dim DropAt = MainFLP.GetChildAtPoint(MainFLP.PointToClient(New Point(e.X, e.Y)))
            If DropAt IsNot Nothing Then
                draggedTest.Parent = MainFLP
                Dim index = MainFLP.Controls.GetChildIndex(DropAt)
                MainFLP.Controls.SetChildIndex(draggedTest, index)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wires only the panel's direct children, so a drag can start from any label inside it.
    ''' </summary>
    Private Sub WireSlidePanel(panel As Control)
        For Each p1 In panel.Controls
            AddHandler CType(p1, Control).MouseDown, AddressOf childs_MouseDown
        Next
    End Sub
    ''' <summary>
    ''' The flag makes sure handlers are added only once; calling this again without it would attach
    ''' duplicate MouseDown handlers.
    ''' </summary>
    Private Sub setfields()
        If Not slideHandlersRegistered Then
            WireSlidePanel(T_Alt)
            WireSlidePanel(T_Spd)
            WireSlidePanel(T_Hdg)
            WireSlidePanel(T_WpETE)
            WireSlidePanel(T_WpBrg)
            WireSlidePanel(T_WpName)
            WireSlidePanel(T_WpDtg)
            slideHandlersRegistered = True
        End If
        Dim c = My.Settings.FormOrder.Count
        ' Each saved name at 1-based position p becomes child index p, and names not listed in the
        ' Select Case are ignored.
        For position As Integer = 1 To c
            Dim tag As String = My.Settings.FormOrder(position - 1)
            Select Case tag
                Case "T_Pilots" : MainFLP.Controls.SetChildIndex(T_Pilots, position)
                Case "T_Alt" : MainFLP.Controls.SetChildIndex(T_Alt, position)
                Case "T_Hdg" : MainFLP.Controls.SetChildIndex(T_Hdg, position)
                Case "T_Spd" : MainFLP.Controls.SetChildIndex(T_Spd, position)
                Case "T_WpName" : MainFLP.Controls.SetChildIndex(T_WpName, position)
                Case "T_WpBrg" : MainFLP.Controls.SetChildIndex(T_WpBrg, position)
                Case "T_WpDtg" : MainFLP.Controls.SetChildIndex(T_WpDtg, position)
                Case "T_WpETE" : MainFLP.Controls.SetChildIndex(T_WpETE, position)
                Case "T_Buttons" : MainFLP.Controls.SetChildIndex(T_Buttons, position)
            End Select
        Next
        ' After the saved order is applied, T_Pilots is pinned to index 0 and the fixed controls
        ' to 9 to 15, overriding FormOrder for them.
        MainFLP.Controls.SetChildIndex(T_Pilots, 0)
        MainFLP.Controls.SetChildIndex(wptData_btn, 9)
        MainFLP.Controls.SetChildIndex(WindsOnOff_btn, 10)
        MainFLP.Controls.SetChildIndex(T_Buttons, 11)
        MainFLP.Controls.SetChildIndex(LiveBtn, 12)
        MainFLP.Controls.SetChildIndex(DrawBtn, 13)
        MainFLP.Controls.SetChildIndex(HideBtn, 14)
        MainFLP.Controls.SetChildIndex(R, 15)

    End Sub
    ''' <summary>
    ''' Recursively adds labels to Main._list, descending only into TableLayoutPanels; calling it
    ''' again adds the same labels a second time.
    ''' </summary>
    Public Sub GetChilds(ByVal control As Control)
        For Each child As Control In control.Controls
            If TypeOf child Is Label Then
                Main._list.Add(child)
            End If
            If TypeOf child Is TableLayoutPanel Then
                GetChilds(child)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves the names of the Panel, Button and Label children in their current child order; this
    ''' is the list setfields reads back. Save runs even if building the list failed.
    ''' </summary>
    Private Sub savePositions()
        Try
            Dim nstring As New List(Of String)
            For Each ctrl As Control In MainFLP.Controls
                If TypeOf ctrl Is Panel Then
                    nstring.Add(ctrl.Name)
                End If
                If TypeOf ctrl Is Button Then
                    nstring.Add(ctrl.Name)
                End If
                If TypeOf ctrl Is Label Then
                    nstring.Add(ctrl.Name)
                End If
            Next
            My.Settings.FormOrder.Clear()
            My.Settings.FormOrder.AddRange(nstring.ToArray)
        Catch ex As Exception

        End Try
        My.Settings.Save()

    End Sub

#End Region

End Class
