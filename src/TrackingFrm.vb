' Declares the controls and the working state of a Windows Forms window: a timer, a background
' worker, many DataGridView text and check-box columns, a binding source, layout panels, labels,
' buttons, check boxes, a numeric box and several custom controls, followed by plain fields for
' coordinates, grid positions, data views, times, colours and layout constants. Every control
' field is declared WithEvents, so any method can bind to its events with a Handles clause. The
' DesignerGenerated attribute tells the Visual Studio designer the class holds designer-managed
' members.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TrackingFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container that designer code uses to own non-visual components such as timers, so that
    ''' disposing the form also disposes them; it stays Nothing until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler may touch controls
    ''' directly, but any slow work inside it freezes the window for that long.
    ''' </summary>
    Friend WithEvents TimerDownload As System.Windows.Forms.Timer
    Friend WithEvents MTrack As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' DoWork runs on a thread-pool thread and must not touch controls; ProgressChanged and
    ''' RunWorkerCompleted are raised back on the thread that called RunWorkerAsync, which is where
    ''' control updates belong.
    ''' </summary>
    Friend WithEvents BackgroundGetData As System.ComponentModel.BackgroundWorker
    Friend WithEvents Name1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Colour1 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' A check-box cell's Value is a Boolean, or a CheckState when ThreeState is set, and a click
    ''' is only committed to the Value when the cell leaves edit mode or CommitEdit is called.
    ''' </summary>
    Friend WithEvents DrawT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents drawP As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TimestampUTCDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PilotDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LonDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LatDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AltDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DirDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WpDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WplonDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WplatDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DtgDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn22 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Filter and Sort on a BindingSource change which rows the bound controls show without
    ''' changing the underlying list, which is supplied through DataSource and DataMember.
    ''' </summary>
    Friend WithEvents LogsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents T_Buttons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BRG_Data As System.Windows.Forms.Label
    Friend WithEvents BRG_lbl As System.Windows.Forms.Label
    Friend WithEvents settingsBtn As System.Windows.Forms.Button
    Friend WithEvents Center_Btn As System.Windows.Forms.Button
    Friend WithEvents WPT_lbl As System.Windows.Forms.Label
    Friend WithEvents SPD_lbl As System.Windows.Forms.Label
    Friend WithEvents HDG_lbl As System.Windows.Forms.Label
    Friend WithEvents Alt_lbl As System.Windows.Forms.Label
    Friend WithEvents WPT_Data As System.Windows.Forms.Label
    Friend WithEvents SPD_data As System.Windows.Forms.Label
    Friend WithEvents HDG_data As System.Windows.Forms.Label
    Friend WithEvents ALT_data As System.Windows.Forms.Label
    Friend WithEvents locateWPT_Btn As System.Windows.Forms.Button
    Friend WithEvents drawWpt_Btn As System.Windows.Forms.Button
    Friend WithEvents clearWPT_Btn As System.Windows.Forms.Button
    Friend WithEvents ETE_lbl As System.Windows.Forms.Label
    Friend WithEvents SW2_lbl As System.Windows.Forms.Label
    Friend WithEvents LiveBtn As OnOFF.onOffBTN
    Friend WithEvents DrawBtn As System.Windows.Forms.Button
    Friend WithEvents Windreading1 As Windreading
    Friend WithEvents EditCB As System.Windows.Forms.CheckBox
    Friend WithEvents cPicker As System.Windows.Forms.Button
    Friend WithEvents Reset_Btn As System.Windows.Forms.Button
    Friend WithEvents Label30 As Label
    Friend WithEvents moveCB As CheckBox
    ''' <summary>
    ''' A FlowLayoutPanel places children in the order of its Controls collection, so controls added
    ''' at run time appear after the existing ones unless their child index is changed.
    ''' </summary>
    Friend WithEvents T_Pilots As FlowLayoutPanel
    Friend WithEvents TimeOut_NUD As NumericUpDown
    Friend WithEvents Label31 As Label
    Friend WithEvents WindsExportBtn As Button
    Friend WithEvents TOWarning As CheckBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ClearDataBtn2 As Button
    Friend WithEvents D_alt As DataGridViewTextBoxColumn
    Friend WithEvents D_spd As DataGridViewTextBoxColumn
    Friend WithEvents D_dir As DataGridViewTextBoxColumn

#Region "fields"

    ''' <summary>Minimum / maximum download timeout in seconds (see <see cref="GetTrackingDownloadTimeoutMs"/>).</summary>
    Private Const TrackingDownloadTimeoutMinSeconds As Integer = 8
    ''' <summary>
    ''' Any clamp between these two constants needs Min not above Max; with 8 and 180, a requested 5
    ''' s would come out as 8 s and 300 s as 180 s.
    ''' </summary>
    Private Const TrackingDownloadTimeoutMaxSeconds As Integer = 180

    ''' <summary>
    ''' A DateTime field starts as DateTime.MinValue, so until it is assigned, every real timestamp
    ''' compares as later than it.
    ''' </summary>
    Dim fDate As DateTime

    ''' <summary>
    ''' Members of a value held as Object can only be reached through late binding, which Option
    ''' Strict On forbids, or after a cast to its real type.
    ''' </summary>
    Dim modifyme As Object

    Dim indexNo As System.Windows.Forms.Control

    ' The drag cursor
    Dim dragcursor As System.Windows.Forms.Cursor

    Dim dragtype As System.Type

    ''' <summary>
    ''' In ddmm.mmm form, 5130.500 means 51 degrees and 30.5 minutes, which is 51 + 30.5 / 60 =
    ''' 51.5083 decimal degrees.
    ''' </summary>
    Dim _p1Lat As Double    ' start line coords ddmm.mmm
    Dim _p1Lon As Double
    Dim _p1Alt As Double
    ''' <summary>
    ''' In VB.NET the As clause applies to every name in the list, so wlt and wln are both Double
    ''' and both start at 0.
    ''' </summary>
    Dim wlt, wln As Double    ' wpt lat and long
    Dim wn As String
    Dim Lplotstr As String
    ''' <summary>
    ''' While this is still DateTime.MinValue, an "ignore entries before" test lets every entry
    ''' through.
    ''' </summary>
    Dim ignoreBefore As DateTime

    ''' <summary>
    ''' Saves and loads the team list, tracking data, winds and last pilot (<see cref="persistence"/>).
    ''' </summary>
    Dim _persistence As TrackingPersistence
    ''' <summary>
    ''' Each pop-out form stays Nothing until it is created, and a modeless form that has been
    ''' closed is disposed, so IsDisposed must be checked before it is shown again.
    ''' </summary>
    Private settingsFrm As TrackingSettingsFrm
    Private windsFrm As TrackingWindsFrm
    ''' <summary>Gap between the pop-out window and the main form (HideBtn is hidden by design).</summary>
    Private Const SettingsFormMargin As Integer = 3
    ''' <summary>Inset between pop-out form edge and the <b>Settings</b> group (<see cref="TrackingSettingsFrm"/> padding).</summary>
    Private Const SettingsPanelInset As Integer = 4
    ''' <summary>Inset from the <b>Stream</b> panel border (<see cref="StreamP"/> padding).</summary>
    Private Const StreamGroupContentPadding As Integer = 2
    ''' <summary>Inner row sum necessary to show descripter for Colour, Widnows, Dot etc.</summary>
    Private Const StreamContentHeight As Integer = 160 ' includes group title baseline
    ''' <summary>Default <b>Stream</b> GroupBox chrome above the content box (when not maximized).</summary>
    Private Const StreamGroupChromeHeight As Integer = 22
    ''' <summary>Pop-out winds window (<see cref="TrackingWindsFrm"/>): table padding ×2 plus two 5 px columns.</summary>
    Friend Const WindsWindowClientWidth As Integer = 171
    ''' <summary>Pop-out winds window outer width (client + form margins).</summary>
    Private Const WindsWindowOuterWidth As Integer = 175
    ''' <summary>
    ''' These Integer fields start at 0, which is also a valid row or column index, so zero cannot
    ''' mean "no cell chosen".
    ''' </summary>
    Dim dgvCount As Integer
    Dim dgvCell As Integer
    Dim dgvRow As Integer
    Dim dgvCol As Integer

    ''' <summary>
    ''' A DataView filters and sorts a DataTable without copying its rows, so edits made through the
    ''' view change the table itself.
    ''' </summary>
    Dim Current As DataView
    Dim dv3 As DataView
    Dim lName As String
    Dim lRowNo As Integer
    Dim lTrkNo As Integer
    Dim cName As String
    Dim cRowNo As Integer
    Dim cColour As Integer
    Dim cTrkNo As Integer

    ''' <summary>
    ''' Boolean fields start as False.
    ''' </summary>
    Dim drawProjection As Boolean
    Dim latscale As Double
    Dim lonscale As Double
    Dim calPosition2 As Double
    Dim lastcount As Integer
    Dim rtd As Boolean

    ''' <summary>
    ''' A TimeSpan field starts as TimeSpan.Zero.
    ''' </summary>
    Dim deltatime As TimeSpan
    Dim timestamp As DateTime
    Dim LastTime As DateTime
    Dim age As TimeSpan

    Dim count As Integer
    Dim currentLevel As Integer
    ''' <summary>
    ''' If an average is taken as this Double sum divided by the Integer count, the division is
    ''' floating-point, so a zero count gives NaN or infinity instead of an exception.
    ''' </summary>
    Dim sumTrk As Double
    Dim avTrk As Double
    Dim fw0 As Double
    ''' <summary>
    ''' False by default.
    ''' </summary>
    Dim TWDGVPause As Boolean


#End Region 'fields

#Region "Properties"
    ''' <summary>
    ''' Color fields start as Color.Empty; assigning Color.Empty to a control's ForeColor or
    ''' BackColor makes the control take the colour from its parent again instead of keeping its
    ''' own.
    ''' </summary>
    Dim T_Alt_c As Color
    Dim T_Hdg_c As Color
    Dim T_Spd_c As Color
    Dim T_WpName_c As Color
    Dim T_WpBrg_c As Color
    Dim T_WpDtg_c As Color
    Dim T_WpETE_c As Color

    ''' <summary>
    ''' This has the same value as StreamGroupChromeHeight but is a separate constant, so changing
    ''' one group's chrome height leaves the other unchanged.
    ''' </summary>
    Private Const SettingsGroupChromeHeight As Integer = 22

#End Region 'properties

End Class
