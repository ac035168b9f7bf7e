Partial Class TrackingFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer. Only the controls and components that the code uses
    'are created; the other declared fields stay Nothing.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TimerDownload = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDraw = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundGetData = New System.ComponentModel.BackgroundWorker()
        Me.DS1 = New Tracking.DS1()
        Me.Windreading1 = New Tracking.Windreading()
        Me.TeamWindsBS = New System.Windows.Forms.BindingSource(Me.components)
        Me.LogsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.MainFLP = New System.Windows.Forms.FlowLayoutPanel()
        Me.T_Pilots = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.PilotSel = New System.Windows.Forms.CheckBox()
        Me.btnDGV = New System.Windows.Forms.DataGridView()
        Me.TrackedDGV = New System.Windows.Forms.DataGridView()
        Me.tpDGV = New System.Windows.Forms.DataGridView()
        Me.TwindsDGV = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.D_alt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.D_spd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.D_dir = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.T_Alt = New System.Windows.Forms.TableLayoutPanel()
        Me.Alt_lbl = New System.Windows.Forms.Label()
        Me.ALT_data = New System.Windows.Forms.Label()
        Me.T_Hdg = New System.Windows.Forms.TableLayoutPanel()
        Me.HDG_lbl = New System.Windows.Forms.Label()
        Me.HDG_data = New System.Windows.Forms.Label()
        Me.T_Spd = New System.Windows.Forms.TableLayoutPanel()
        Me.SPD_lbl = New System.Windows.Forms.Label()
        Me.SPD_data = New System.Windows.Forms.Label()
        Me.T_WpName = New System.Windows.Forms.TableLayoutPanel()
        Me.WPT_lbl = New System.Windows.Forms.Label()
        Me.WPT_Data = New System.Windows.Forms.Label()
        Me.T_WpBrg = New System.Windows.Forms.TableLayoutPanel()
        Me.BRG_lbl = New System.Windows.Forms.Label()
        Me.BRG_Data = New System.Windows.Forms.Label()
        Me.T_WpDtg = New System.Windows.Forms.TableLayoutPanel()
        Me.DTG_lbl = New System.Windows.Forms.Label()
        Me.DTG_data = New System.Windows.Forms.Label()
        Me.T_WpETE = New System.Windows.Forms.TableLayoutPanel()
        Me.ETE_lbl = New System.Windows.Forms.Label()
        Me.ETE_data = New System.Windows.Forms.Label()
        Me.wptData_btn = New OnOFF.onOffBTN()
        Me.WindsOnOff_btn = New OnOFF.onOffBTN()
        Me.LiveBtn = New OnOFF.onOffBTN()
        Me.PauseB = New OnOFF.onOffBTN()
        Me.TrackCrew_Btn = New OnOFF.onOffBTN()
        Me.T_Buttons = New System.Windows.Forms.TableLayoutPanel()
        Me.T_Settings = New System.Windows.Forms.TableLayoutPanel()
        Me.T_Stream = New System.Windows.Forms.TableLayoutPanel()
        Me.settingsBtn = New System.Windows.Forms.Button()
        Me.Center_Btn = New System.Windows.Forms.Button()
        Me.Crew_Btn = New System.Windows.Forms.Button()
        Me.locateWPT_Btn = New System.Windows.Forms.Button()
        Me.drawWpt_Btn = New System.Windows.Forms.Button()
        Me.clearWPT_Btn = New System.Windows.Forms.Button()
        Me.displayOptions_Btn = New System.Windows.Forms.Button()
        Me.trackProj_Btn = New System.Windows.Forms.Button()
        Me.showTrack_Btn = New System.Windows.Forms.Button()
        Me.EditList_Btn = New System.Windows.Forms.Button()
        Me.addRow_Btn = New System.Windows.Forms.Button()
        Me.delRow_Btn = New System.Windows.Forms.Button()
        Me.ClearAll_Btn = New System.Windows.Forms.Button()
        Me.Import_Btn = New System.Windows.Forms.Button()
        Me.Export_Btn = New System.Windows.Forms.Button()
        Me.projectedTrackColour_btn = New System.Windows.Forms.Button()
        Me.crewColour_Btn = New System.Windows.Forms.Button()
        Me.cPicker = New System.Windows.Forms.Button()
        Me.Reset_Btn = New System.Windows.Forms.Button()
        Me.ShowData2_Btn = New System.Windows.Forms.Button()
        Me.ShowData_Btn = New System.Windows.Forms.Button()
        Me.ClearDataBtn1 = New System.Windows.Forms.Button()
        Me.closeSettings2_btn = New System.Windows.Forms.Button()
        Me.SaveData_btn = New System.Windows.Forms.Button()
        Me.LoadData_Btn = New System.Windows.Forms.Button()
        Me.ClearData_Btn = New System.Windows.Forms.Button()
        Me.ClearDataBtn2 = New System.Windows.Forms.Button()
        Me.DGVShow_Btn = New System.Windows.Forms.Button()
        Me.DrawBtn = New System.Windows.Forms.Button()
        Me.HideBtn = New System.Windows.Forms.Button()
        Me.WindsExportBtn = New System.Windows.Forms.Button()
        Me.R = New System.Windows.Forms.Label()
        Me.ErrorMsg = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.myID_Lbl = New System.Windows.Forms.Label()
        Me.VersionLBL = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.time1 = New System.Windows.Forms.Label()
        Me.SW2_lbl = New System.Windows.Forms.Label()
        Me.dLoad = New System.Windows.Forms.NumericUpDown()
        Me.drawSec = New System.Windows.Forms.NumericUpDown()
        Me.IgnoreHrs = New System.Windows.Forms.NumericUpDown()
        Me.TimeOut_NUD = New System.Windows.Forms.NumericUpDown()
        Me.ProjTrackLine = New System.Windows.Forms.NumericUpDown()
        Me.projectedLength = New System.Windows.Forms.NumericUpDown()
        Me.CrewDotSize = New System.Windows.Forms.NumericUpDown()
        Me.TOWarning = New System.Windows.Forms.CheckBox()
        Me.EditCB = New System.Windows.Forms.CheckBox()
        Me.moveCB = New System.Windows.Forms.CheckBox()
        Me.SettingsP = New System.Windows.Forms.GroupBox()
        Me.StreamP = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TwindsBox = New System.Windows.Forms.GroupBox()
        Me.RTB = New System.Windows.Forms.RichTextBox()
        Me.DGV_Panel = New System.Windows.Forms.Panel()
        CType(Me.DS1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Windreading1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TeamWindsBS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LogsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackedDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tpDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TwindsDGV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dLoad, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.drawSec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IgnoreHrs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimeOut_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjTrackLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.projectedLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CrewDotSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.MainFLP.SuspendLayout()
        Me.T_Pilots.SuspendLayout()
        Me.T_Buttons.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.SettingsP.SuspendLayout()
        Me.T_Settings.SuspendLayout()
        Me.StreamP.SuspendLayout()
        Me.T_Stream.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.DGV_Panel.SuspendLayout()
        Me.TwindsBox.SuspendLayout()
        Me.T_Alt.SuspendLayout()
        Me.T_Hdg.SuspendLayout()
        Me.T_Spd.SuspendLayout()
        Me.T_WpName.SuspendLayout()
        Me.T_WpBrg.SuspendLayout()
        Me.T_WpDtg.SuspendLayout()
        Me.T_WpETE.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimerDownload
        '
        Me.TimerDownload.Interval = 10000
        '
        'TimerDraw
        '
        Me.TimerDraw.Interval = 5000
        '
        'BackgroundGetData
        '
        Me.BackgroundGetData.WorkerSupportsCancellation = True
        '
        'DS1
        '
        Me.DS1.DataSetName = "DS1"
        '
        'Windreading1
        '
        Me.Windreading1.DataSetName = "Windreading"
        '
        'TeamWindsBS
        '
        Me.TeamWindsBS.DataMember = "wR"
        Me.TeamWindsBS.DataSource = Me.Windreading1
        '
        'LogsBindingSource
        '
        Me.LogsBindingSource.DataMember = "DT1"
        Me.LogsBindingSource.DataSource = Me.DS1
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.MainFLP)
        Me.FlowLayoutPanel1.Controls.Add(Me.FlowLayoutPanel3)
        Me.FlowLayoutPanel1.Controls.Add(Me.TwindsBox)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.MaximumSize = New System.Drawing.Size(156, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'MainFLP
        '
        Me.MainFLP.AllowDrop = True
        Me.MainFLP.AutoSize = True
        Me.MainFLP.Controls.Add(Me.T_Pilots)
        Me.MainFLP.Controls.Add(Me.ErrorMsg)
        Me.MainFLP.Controls.Add(Me.T_Alt)
        Me.MainFLP.Controls.Add(Me.T_Hdg)
        Me.MainFLP.Controls.Add(Me.T_Spd)
        Me.MainFLP.Controls.Add(Me.T_WpName)
        Me.MainFLP.Controls.Add(Me.T_WpBrg)
        Me.MainFLP.Controls.Add(Me.T_WpDtg)
        Me.MainFLP.Controls.Add(Me.T_WpETE)
        Me.MainFLP.Controls.Add(Me.wptData_btn)
        Me.MainFLP.Controls.Add(Me.WindsOnOff_btn)
        Me.MainFLP.Controls.Add(Me.T_Buttons)
        Me.MainFLP.Controls.Add(Me.LiveBtn)
        Me.MainFLP.Controls.Add(Me.DrawBtn)
        Me.MainFLP.Controls.Add(Me.HideBtn)
        Me.MainFLP.Controls.Add(Me.R)
        Me.MainFLP.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.MainFLP.Margin = New System.Windows.Forms.Padding(0)
        Me.MainFLP.Name = "MainFLP"
        Me.MainFLP.WrapContents = False
        '
        'T_Pilots
        '
        Me.T_Pilots.AutoSize = True
        Me.T_Pilots.Controls.Add(Me.PilotSel)
        Me.T_Pilots.Controls.Add(Me.btnDGV)
        Me.T_Pilots.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.T_Pilots.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.T_Pilots.Name = "T_Pilots"
        Me.T_Pilots.WrapContents = False
        '
        'PilotSel
        '
        Me.PilotSel.Appearance = System.Windows.Forms.Appearance.Button
        Me.PilotSel.Margin = New System.Windows.Forms.Padding(0)
        Me.PilotSel.Name = "PilotSel"
        Me.PilotSel.Size = New System.Drawing.Size(150, 30)
        Me.PilotSel.Text = "Select a pilot"
        Me.PilotSel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDGV
        '
        Me.btnDGV.AllowUserToAddRows = False
        Me.btnDGV.AllowUserToDeleteRows = False
        Me.btnDGV.AutoGenerateColumns = False
        Me.btnDGV.BackgroundColor = System.Drawing.SystemColors.Control
        Me.btnDGV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.btnDGV.ColumnHeadersVisible = False
        Me.btnDGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        Me.btnDGV.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDGV.Name = "btnDGV"
        Me.btnDGV.ReadOnly = True
        Me.btnDGV.RowHeadersVisible = False
        Me.btnDGV.RowTemplate.Height = 30
        Me.btnDGV.Size = New System.Drawing.Size(150, 0)
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Id"
        Me.DataGridViewTextBoxColumn1.Name = "Id"
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "PID"
        Me.DataGridViewTextBoxColumn2.Name = "PID"
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "pilot"
        Me.DataGridViewTextBoxColumn3.Name = "pilot"
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "PC"
        Me.DataGridViewTextBoxColumn4.Name = "PC"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "retrieve"
        Me.DataGridViewTextBoxColumn5.Name = "retrieve"
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "trk"
        Me.DataGridViewTextBoxColumn6.Name = "trk"
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "width"
        Me.DataGridViewTextBoxColumn7.Name = "width"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "button"
        Me.DataGridViewTextBoxColumn8.Name = "button"
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'ErrorMsg
        '
        Me.ErrorMsg.AutoSize = True
        Me.ErrorMsg.BackColor = System.Drawing.Color.Silver
        Me.ErrorMsg.MaximumSize = New System.Drawing.Size(150, 0)
        Me.ErrorMsg.MinimumSize = New System.Drawing.Size(150, 0)
        Me.ErrorMsg.Name = "ErrorMsg"
        '
        'T_Alt
        '
        Me.T_Alt.BackColor = System.Drawing.SystemColors.Control
        Me.T_Alt.ColumnCount = 1
        Me.T_Alt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_Alt.Controls.Add(Me.Alt_lbl, 0, 0)
        Me.T_Alt.Controls.Add(Me.ALT_data, 0, 1)
        Me.T_Alt.Name = "T_Alt"
        Me.T_Alt.RowCount = 2
        Me.T_Alt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_Alt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_Alt.Size = New System.Drawing.Size(150, 52)
        '
        'Alt_lbl
        '
        Me.Alt_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Alt_lbl.Name = "Alt_lbl"
        Me.Alt_lbl.Text = "ALT (ft)"
        Me.Alt_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ALT_data
        '
        Me.ALT_data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c1", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ALT_data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c1f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ALT_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ALT_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.ALT_data.Margin = New System.Windows.Forms.Padding(0)
        Me.ALT_data.Name = "ALT_data"
        Me.ALT_data.Text = "--"
        Me.ALT_data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_Hdg
        '
        Me.T_Hdg.BackColor = System.Drawing.SystemColors.Control
        Me.T_Hdg.ColumnCount = 1
        Me.T_Hdg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_Hdg.Controls.Add(Me.HDG_lbl, 0, 0)
        Me.T_Hdg.Controls.Add(Me.HDG_data, 0, 1)
        Me.T_Hdg.Name = "T_Hdg"
        Me.T_Hdg.RowCount = 2
        Me.T_Hdg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_Hdg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_Hdg.Size = New System.Drawing.Size(150, 52)
        '
        'HDG_lbl
        '
        Me.HDG_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HDG_lbl.Name = "HDG_lbl"
        Me.HDG_lbl.Text = "HDG - T"
        Me.HDG_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HDG_data
        '
        Me.HDG_data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c2", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.HDG_data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c2f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.HDG_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HDG_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.HDG_data.Margin = New System.Windows.Forms.Padding(0)
        Me.HDG_data.Name = "HDG_data"
        Me.HDG_data.Text = "--"
        Me.HDG_data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_Spd
        '
        Me.T_Spd.BackColor = System.Drawing.SystemColors.Control
        Me.T_Spd.ColumnCount = 1
        Me.T_Spd.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_Spd.Controls.Add(Me.SPD_lbl, 0, 0)
        Me.T_Spd.Controls.Add(Me.SPD_data, 0, 1)
        Me.T_Spd.Name = "T_Spd"
        Me.T_Spd.RowCount = 2
        Me.T_Spd.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_Spd.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_Spd.Size = New System.Drawing.Size(150, 52)
        '
        'SPD_lbl
        '
        Me.SPD_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPD_lbl.Name = "SPD_lbl"
        Me.SPD_lbl.Text = "SPD (km/h)"
        Me.SPD_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SPD_data
        '
        Me.SPD_data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c3", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.SPD_data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c3f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.SPD_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPD_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.SPD_data.Margin = New System.Windows.Forms.Padding(0)
        Me.SPD_data.Name = "SPD_data"
        Me.SPD_data.Text = "--"
        Me.SPD_data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_WpName
        '
        Me.T_WpName.BackColor = System.Drawing.SystemColors.Control
        Me.T_WpName.ColumnCount = 1
        Me.T_WpName.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_WpName.Controls.Add(Me.WPT_lbl, 0, 0)
        Me.T_WpName.Controls.Add(Me.WPT_Data, 0, 1)
        Me.T_WpName.Name = "T_WpName"
        Me.T_WpName.RowCount = 2
        Me.T_WpName.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_WpName.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_WpName.Size = New System.Drawing.Size(150, 52)
        '
        'WPT_lbl
        '
        Me.WPT_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WPT_lbl.Name = "WPT_lbl"
        Me.WPT_lbl.Text = "WPT"
        Me.WPT_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WPT_Data
        '
        Me.WPT_Data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c4", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.WPT_Data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c4f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.WPT_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WPT_Data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.WPT_Data.Margin = New System.Windows.Forms.Padding(0)
        Me.WPT_Data.Name = "WPT_Data"
        Me.WPT_Data.Text = "--"
        Me.WPT_Data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_WpBrg
        '
        Me.T_WpBrg.BackColor = System.Drawing.SystemColors.Control
        Me.T_WpBrg.ColumnCount = 1
        Me.T_WpBrg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_WpBrg.Controls.Add(Me.BRG_lbl, 0, 0)
        Me.T_WpBrg.Controls.Add(Me.BRG_Data, 0, 1)
        Me.T_WpBrg.Name = "T_WpBrg"
        Me.T_WpBrg.RowCount = 2
        Me.T_WpBrg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_WpBrg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_WpBrg.Size = New System.Drawing.Size(150, 52)
        '
        'BRG_lbl
        '
        Me.BRG_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BRG_lbl.Name = "BRG_lbl"
        Me.BRG_lbl.Text = "BRG - T"
        Me.BRG_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BRG_Data
        '
        Me.BRG_Data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c5", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.BRG_Data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c5f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.BRG_Data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BRG_Data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.BRG_Data.Margin = New System.Windows.Forms.Padding(0)
        Me.BRG_Data.Name = "BRG_Data"
        Me.BRG_Data.Text = "--"
        Me.BRG_Data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_WpDtg
        '
        Me.T_WpDtg.BackColor = System.Drawing.SystemColors.Control
        Me.T_WpDtg.ColumnCount = 1
        Me.T_WpDtg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_WpDtg.Controls.Add(Me.DTG_lbl, 0, 0)
        Me.T_WpDtg.Controls.Add(Me.DTG_data, 0, 1)
        Me.T_WpDtg.Name = "T_WpDtg"
        Me.T_WpDtg.RowCount = 2
        Me.T_WpDtg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_WpDtg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_WpDtg.Size = New System.Drawing.Size(150, 52)
        '
        'DTG_lbl
        '
        Me.DTG_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DTG_lbl.Name = "DTG_lbl"
        Me.DTG_lbl.Text = "DTG"
        Me.DTG_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DTG_data
        '
        Me.DTG_data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c6", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.DTG_data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c6f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.DTG_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DTG_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.DTG_data.Margin = New System.Windows.Forms.Padding(0)
        Me.DTG_data.Name = "DTG_data"
        Me.DTG_data.Text = "--"
        Me.DTG_data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_WpETE
        '
        Me.T_WpETE.BackColor = System.Drawing.SystemColors.Control
        Me.T_WpETE.ColumnCount = 1
        Me.T_WpETE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.T_WpETE.Controls.Add(Me.ETE_lbl, 0, 0)
        Me.T_WpETE.Controls.Add(Me.ETE_data, 0, 1)
        Me.T_WpETE.Name = "T_WpETE"
        Me.T_WpETE.RowCount = 2
        Me.T_WpETE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_WpETE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.T_WpETE.Size = New System.Drawing.Size(150, 52)
        '
        'ETE_lbl
        '
        Me.ETE_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ETE_lbl.Name = "ETE_lbl"
        Me.ETE_lbl.Text = "ETE"
        Me.ETE_lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ETE_data
        '
        Me.ETE_data.DataBindings.Add(New System.Windows.Forms.Binding("BackColor", Global.Tracking.My.MySettings.Default, "c7", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ETE_data.DataBindings.Add(New System.Windows.Forms.Binding("ForeColor", Global.Tracking.My.MySettings.Default, "c7f", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ETE_data.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ETE_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold)
        Me.ETE_data.Margin = New System.Windows.Forms.Padding(0)
        Me.ETE_data.Name = "ETE_data"
        Me.ETE_data.Text = "--"
        Me.ETE_data.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'wptData_btn
        '
        Me.wptData_btn.Appearance = System.Windows.Forms.Appearance.Button
        Me.wptData_btn.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.Tracking.My.MySettings.Default, "ShowWptData", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.wptData_btn.Name = "wptData_btn"
        Me.wptData_btn.Size = New System.Drawing.Size(150, 26)
        Me.wptData_btn.Text = "Waypoint data"
        Me.wptData_btn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WindsOnOff_btn
        '
        Me.WindsOnOff_btn.Appearance = System.Windows.Forms.Appearance.Button
        Me.WindsOnOff_btn.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.Tracking.My.MySettings.Default, "WindsShow", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.WindsOnOff_btn.Name = "WindsOnOff_btn"
        Me.WindsOnOff_btn.Size = New System.Drawing.Size(150, 26)
        Me.WindsOnOff_btn.Text = "Winds"
        Me.WindsOnOff_btn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'T_Buttons
        '
        Me.T_Buttons.ColumnCount = 3
        Me.T_Buttons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.T_Buttons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.T_Buttons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.T_Buttons.Controls.Add(Me.settingsBtn, 0, 0)
        Me.T_Buttons.Controls.Add(Me.Center_Btn, 1, 0)
        Me.T_Buttons.Controls.Add(Me.Crew_Btn, 2, 0)
        Me.T_Buttons.Controls.Add(Me.locateWPT_Btn, 0, 1)
        Me.T_Buttons.Controls.Add(Me.drawWpt_Btn, 1, 1)
        Me.T_Buttons.Controls.Add(Me.clearWPT_Btn, 2, 1)
        Me.T_Buttons.Controls.Add(Me.displayOptions_Btn, 0, 2)
        Me.T_Buttons.Controls.Add(Me.trackProj_Btn, 1, 2)
        Me.T_Buttons.Controls.Add(Me.showTrack_Btn, 2, 2)
        Me.T_Buttons.Controls.Add(Me.PauseB, 0, 3)
        Me.T_Buttons.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!)
        Me.T_Buttons.Name = "T_Buttons"
        Me.T_Buttons.RowCount = 4
        Me.T_Buttons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Buttons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Buttons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Buttons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Buttons.Size = New System.Drawing.Size(150, 112)
        '
        'settingsBtn
        '
        Me.settingsBtn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.settingsBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.settingsBtn.Margin = New System.Windows.Forms.Padding(1)
        Me.settingsBtn.Name = "settingsBtn"
        Me.settingsBtn.Text = "Settings"
        Me.settingsBtn.UseVisualStyleBackColor = False
        '
        'Center_Btn
        '
        Me.Center_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Center_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Center_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.Center_Btn.Name = "Center_Btn"
        Me.Center_Btn.Text = "Centre"
        Me.Center_Btn.UseVisualStyleBackColor = False
        '
        'Crew_Btn
        '
        Me.Crew_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Crew_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Crew_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.Crew_Btn.Name = "Crew_Btn"
        Me.Crew_Btn.Text = "Crew"
        Me.Crew_Btn.UseVisualStyleBackColor = False
        '
        'locateWPT_Btn
        '
        Me.locateWPT_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.locateWPT_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.locateWPT_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.locateWPT_Btn.Name = "locateWPT_Btn"
        Me.locateWPT_Btn.Text = "Find WPT"
        Me.locateWPT_Btn.UseVisualStyleBackColor = False
        '
        'drawWpt_Btn
        '
        Me.drawWpt_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.drawWpt_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.drawWpt_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.drawWpt_Btn.Name = "drawWpt_Btn"
        Me.drawWpt_Btn.Text = "Draw WPT"
        Me.drawWpt_Btn.UseVisualStyleBackColor = False
        '
        'clearWPT_Btn
        '
        Me.clearWPT_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.clearWPT_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clearWPT_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.clearWPT_Btn.Name = "clearWPT_Btn"
        Me.clearWPT_Btn.Text = "Clear WPT"
        Me.clearWPT_Btn.UseVisualStyleBackColor = False
        '
        'displayOptions_Btn
        '
        Me.displayOptions_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.displayOptions_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.displayOptions_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.displayOptions_Btn.Name = "displayOptions_Btn"
        Me.displayOptions_Btn.UseVisualStyleBackColor = False
        '
        'trackProj_Btn
        '
        Me.trackProj_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.trackProj_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trackProj_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.trackProj_Btn.Name = "trackProj_Btn"
        Me.trackProj_Btn.Text = "Proj."
        Me.trackProj_Btn.UseVisualStyleBackColor = False
        '
        'showTrack_Btn
        '
        Me.showTrack_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.showTrack_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.showTrack_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.showTrack_Btn.Name = "showTrack_Btn"
        Me.showTrack_Btn.Text = "Track"
        Me.showTrack_Btn.UseVisualStyleBackColor = False
        '
        'PauseB
        '
        Me.PauseB.Appearance = System.Windows.Forms.Appearance.Button
        Me.PauseB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PauseB.Margin = New System.Windows.Forms.Padding(1)
        Me.PauseB.Name = "PauseB"
        Me.PauseB.Text = "Pause"
        Me.PauseB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LiveBtn
        '
        Me.LiveBtn.Appearance = System.Windows.Forms.Appearance.Button
        Me.LiveBtn.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.Tracking.My.MySettings.Default, "Live", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.LiveBtn.Name = "LiveBtn"
        Me.LiveBtn.Size = New System.Drawing.Size(150, 26)
        Me.LiveBtn.Text = "Live drawing"
        Me.LiveBtn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DrawBtn
        '
        Me.DrawBtn.Name = "DrawBtn"
        Me.DrawBtn.Size = New System.Drawing.Size(150, 26)
        Me.DrawBtn.Text = "Draw"
        Me.DrawBtn.UseVisualStyleBackColor = True
        '
        'HideBtn
        '
        Me.HideBtn.Name = "HideBtn"
        Me.HideBtn.Size = New System.Drawing.Size(150, 26)
        Me.HideBtn.Text = "Hide"
        Me.HideBtn.UseVisualStyleBackColor = True
        '
        'R
        '
        Me.R.BackColor = System.Drawing.Color.Red
        Me.R.Name = "R"
        Me.R.Size = New System.Drawing.Size(150, 12)
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.AutoSize = True
        Me.FlowLayoutPanel3.Controls.Add(Me.SettingsP)
        Me.FlowLayoutPanel3.Controls.Add(Me.StreamP)
        Me.FlowLayoutPanel3.Controls.Add(Me.GroupBox2)
        Me.FlowLayoutPanel3.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Visible = False
        Me.FlowLayoutPanel3.WrapContents = False
        '
        'SettingsP
        '
        Me.SettingsP.Controls.Add(Me.T_Settings)
        Me.SettingsP.Name = "SettingsP"
        Me.SettingsP.Size = New System.Drawing.Size(233, 600)
        Me.SettingsP.Text = "Settings"
        '
        'T_Settings
        '
        Me.T_Settings.ColumnCount = 3
        Me.T_Settings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.T_Settings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.T_Settings.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33!))
        Me.T_Settings.Controls.Add(Me.EditList_Btn, 0, 0)
        Me.T_Settings.Controls.Add(Me.addRow_Btn, 1, 0)
        Me.T_Settings.Controls.Add(Me.delRow_Btn, 2, 0)
        Me.T_Settings.Controls.Add(Me.TrackedDGV, 0, 1)
        Me.T_Settings.Controls.Add(Me.ClearAll_Btn, 0, 2)
        Me.T_Settings.Controls.Add(Me.Import_Btn, 1, 2)
        Me.T_Settings.Controls.Add(Me.Export_Btn, 2, 2)
        Me.T_Settings.Controls.Add(Me.Label1, 0, 3)
        Me.T_Settings.Controls.Add(Me.dLoad, 2, 3)
        Me.T_Settings.Controls.Add(Me.Label3, 0, 4)
        Me.T_Settings.Controls.Add(Me.drawSec, 2, 4)
        Me.T_Settings.Controls.Add(Me.Label29, 0, 5)
        Me.T_Settings.Controls.Add(Me.IgnoreHrs, 2, 5)
        Me.T_Settings.Controls.Add(Me.Label31, 0, 6)
        Me.T_Settings.Controls.Add(Me.TimeOut_NUD, 2, 6)
        Me.T_Settings.Controls.Add(Me.TOWarning, 0, 7)
        Me.T_Settings.Controls.Add(Me.Label2, 0, 8)
        Me.T_Settings.Controls.Add(Me.ProjTrackLine, 2, 8)
        Me.T_Settings.Controls.Add(Me.Label4, 0, 9)
        Me.T_Settings.Controls.Add(Me.projectedLength, 2, 9)
        Me.T_Settings.Controls.Add(Me.Label13, 0, 10)
        Me.T_Settings.Controls.Add(Me.projectedTrackColour_btn, 2, 10)
        Me.T_Settings.Controls.Add(Me.TrackCrew_Btn, 0, 11)
        Me.T_Settings.Controls.Add(Me.crewColour_Btn, 1, 11)
        Me.T_Settings.Controls.Add(Me.CrewDotSize, 2, 11)
        Me.T_Settings.Controls.Add(Me.EditCB, 0, 12)
        Me.T_Settings.Controls.Add(Me.moveCB, 1, 12)
        Me.T_Settings.Controls.Add(Me.cPicker, 2, 12)
        Me.T_Settings.Controls.Add(Me.Reset_Btn, 0, 13)
        Me.T_Settings.Controls.Add(Me.ShowData2_Btn, 1, 13)
        Me.T_Settings.Controls.Add(Me.ShowData_Btn, 2, 13)
        Me.T_Settings.Controls.Add(Me.ClearDataBtn1, 0, 14)
        Me.T_Settings.Controls.Add(Me.closeSettings2_btn, 2, 14)
        Me.T_Settings.Controls.Add(Me.myID_Lbl, 0, 15)
        Me.T_Settings.Controls.Add(Me.VersionLBL, 0, 16)
        Me.T_Settings.SetColumnSpan(Me.TrackedDGV, 3)
        Me.T_Settings.SetColumnSpan(Me.Label1, 2)
        Me.T_Settings.SetColumnSpan(Me.Label3, 2)
        Me.T_Settings.SetColumnSpan(Me.Label29, 2)
        Me.T_Settings.SetColumnSpan(Me.Label31, 2)
        Me.T_Settings.SetColumnSpan(Me.TOWarning, 3)
        Me.T_Settings.SetColumnSpan(Me.Label2, 2)
        Me.T_Settings.SetColumnSpan(Me.Label4, 2)
        Me.T_Settings.SetColumnSpan(Me.Label13, 2)
        Me.T_Settings.SetColumnSpan(Me.ClearDataBtn1, 2)
        Me.T_Settings.SetColumnSpan(Me.myID_Lbl, 3)
        Me.T_Settings.SetColumnSpan(Me.VersionLBL, 3)
        Me.T_Settings.Location = New System.Drawing.Point(4, 15)
        Me.T_Settings.Name = "T_Settings"
        Me.T_Settings.RowCount = 17
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.T_Settings.Size = New System.Drawing.Size(225, 560)
        '
        'EditList_Btn
        '
        Me.EditList_Btn.BackColor = System.Drawing.Color.LightSteelBlue
        Me.EditList_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditList_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.EditList_Btn.Name = "EditList_Btn"
        Me.EditList_Btn.Text = "Edit"
        '
        'addRow_Btn
        '
        Me.addRow_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.addRow_Btn.Enabled = False
        Me.addRow_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.addRow_Btn.Name = "addRow_Btn"
        Me.addRow_Btn.Text = "Add"
        '
        'delRow_Btn
        '
        Me.delRow_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.delRow_Btn.Enabled = False
        Me.delRow_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.delRow_Btn.Name = "delRow_Btn"
        Me.delRow_Btn.Text = "Delete"
        '
        'ClearAll_Btn
        '
        Me.ClearAll_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClearAll_Btn.Enabled = False
        Me.ClearAll_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.ClearAll_Btn.Name = "ClearAll_Btn"
        Me.ClearAll_Btn.Text = "Clear all"
        '
        'Import_Btn
        '
        Me.Import_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Import_Btn.Enabled = False
        Me.Import_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.Import_Btn.Name = "Import_Btn"
        Me.Import_Btn.Text = "Import"
        '
        'Export_Btn
        '
        Me.Export_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Export_Btn.Enabled = False
        Me.Export_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.Export_Btn.Name = "Export_Btn"
        Me.Export_Btn.Text = "Export"
        '
        'projectedTrackColour_btn
        '
        Me.projectedTrackColour_btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.projectedTrackColour_btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.projectedTrackColour_btn.Margin = New System.Windows.Forms.Padding(1)
        Me.projectedTrackColour_btn.Name = "projectedTrackColour_btn"
        Me.projectedTrackColour_btn.Text = ""
        '
        'crewColour_Btn
        '
        Me.crewColour_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.crewColour_Btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.crewColour_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.crewColour_Btn.Name = "crewColour_Btn"
        Me.crewColour_Btn.Text = ""
        '
        'cPicker
        '
        Me.cPicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cPicker.Margin = New System.Windows.Forms.Padding(1)
        Me.cPicker.Name = "cPicker"
        Me.cPicker.Text = "Colour"
        '
        'Reset_Btn
        '
        Me.Reset_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Reset_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.Reset_Btn.Name = "Reset_Btn"
        Me.Reset_Btn.Text = "Reset"
        '
        'ShowData2_Btn
        '
        Me.ShowData2_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShowData2_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.ShowData2_Btn.Name = "ShowData2_Btn"
        Me.ShowData2_Btn.Text = "Stream"
        '
        'ShowData_Btn
        '
        Me.ShowData_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShowData_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.ShowData_Btn.Name = "ShowData_Btn"
        Me.ShowData_Btn.Text = "Data"
        '
        'ClearDataBtn1
        '
        Me.ClearDataBtn1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClearDataBtn1.Margin = New System.Windows.Forms.Padding(1)
        Me.ClearDataBtn1.Name = "ClearDataBtn1"
        Me.ClearDataBtn1.Text = "Clear data"
        '
        'closeSettings2_btn
        '
        Me.closeSettings2_btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.closeSettings2_btn.Margin = New System.Windows.Forms.Padding(1)
        Me.closeSettings2_btn.Name = "closeSettings2_btn"
        Me.closeSettings2_btn.Text = "Close"
        '
        'TrackedDGV
        '
        Me.TrackedDGV.AllowUserToAddRows = False
        Me.TrackedDGV.BackgroundColor = System.Drawing.SystemColors.Control
        Me.TrackedDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.TrackedDGV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackedDGV.Enabled = False
        Me.TrackedDGV.Margin = New System.Windows.Forms.Padding(0)
        Me.TrackedDGV.Name = "TrackedDGV"
        Me.TrackedDGV.RowHeadersWidth = 20
        '
        'dLoad
        '
        Me.dLoad.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "DLtime", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.dLoad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dLoad.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.dLoad.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.dLoad.Name = "dLoad"
        Me.dLoad.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Download every (s)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'drawSec
        '
        Me.drawSec.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "drawTime", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.drawSec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.drawSec.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.drawSec.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.drawSec.Name = "drawSec"
        Me.drawSec.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Draw every (s)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IgnoreHrs
        '
        Me.IgnoreHrs.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "IgnoreHours", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.IgnoreHrs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IgnoreHrs.Maximum = New Decimal(New Integer() {48, 0, 0, 0})
        Me.IgnoreHrs.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.IgnoreHrs.Name = "IgnoreHrs"
        Me.IgnoreHrs.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label29
        '
        Me.Label29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label29.Name = "Label29"
        Me.Label29.Text = "Ignore older than (h)"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TimeOut_NUD
        '
        Me.TimeOut_NUD.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "timeout", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TimeOut_NUD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TimeOut_NUD.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.TimeOut_NUD.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.TimeOut_NUD.Name = "TimeOut_NUD"
        Me.TimeOut_NUD.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label31
        '
        Me.Label31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label31.Name = "Label31"
        Me.Label31.Text = "Time-out warning (s)"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProjTrackLine
        '
        Me.ProjTrackLine.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "extWidth", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.ProjTrackLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProjTrackLine.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.ProjTrackLine.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ProjTrackLine.Name = "ProjTrackLine"
        Me.ProjTrackLine.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Track line width"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'projectedLength
        '
        Me.projectedLength.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "extLength", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.projectedLength.Dock = System.Windows.Forms.DockStyle.Fill
        Me.projectedLength.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.projectedLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.projectedLength.Name = "projectedLength"
        Me.projectedLength.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Track line length"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CrewDotSize
        '
        Me.CrewDotSize.DataBindings.Add(New System.Windows.Forms.Binding("Value", Global.Tracking.My.MySettings.Default, "CrewDotSize", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.CrewDotSize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CrewDotSize.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.CrewDotSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.CrewDotSize.Name = "CrewDotSize"
        Me.CrewDotSize.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "Track line colour"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TOWarning
        '
        Me.TOWarning.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.Tracking.My.MySettings.Default, "TOWarning", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TOWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TOWarning.Name = "TOWarning"
        Me.TOWarning.Text = "Warn when the data is late"
        '
        'TrackCrew_Btn
        '
        Me.TrackCrew_Btn.Appearance = System.Windows.Forms.Appearance.Button
        Me.TrackCrew_Btn.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Global.Tracking.My.MySettings.Default, "CrewTracking", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.TrackCrew_Btn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrackCrew_Btn.Margin = New System.Windows.Forms.Padding(1)
        Me.TrackCrew_Btn.Name = "TrackCrew_Btn"
        Me.TrackCrew_Btn.Text = "Crew"
        Me.TrackCrew_Btn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EditCB
        '
        Me.EditCB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditCB.Name = "EditCB"
        Me.EditCB.Text = "Colours"
        '
        'moveCB
        '
        Me.moveCB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moveCB.Name = "moveCB"
        Me.moveCB.Text = "Move"
        '
        'myID_Lbl
        '
        Me.myID_Lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.myID_Lbl.Name = "myID_Lbl"
        Me.myID_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VersionLBL
        '
        Me.VersionLBL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VersionLBL.Name = "VersionLBL"
        Me.VersionLBL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StreamP
        '
        Me.StreamP.Controls.Add(Me.T_Stream)
        Me.StreamP.Name = "StreamP"
        Me.StreamP.Size = New System.Drawing.Size(233, 186)
        Me.StreamP.Text = "Stream"
        '
        'T_Stream
        '
        Me.T_Stream.ColumnCount = 2
        Me.T_Stream.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.T_Stream.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.T_Stream.Controls.Add(Me.Label18, 0, 0)
        Me.T_Stream.Controls.Add(Me.time1, 0, 1)
        Me.T_Stream.Controls.Add(Me.SW2_lbl, 1, 1)
        Me.T_Stream.Controls.Add(Me.RTB, 0, 2)
        Me.T_Stream.SetColumnSpan(Me.Label18, 2)
        Me.T_Stream.SetColumnSpan(Me.RTB, 2)
        Me.T_Stream.Dock = System.Windows.Forms.DockStyle.Fill
        Me.T_Stream.Name = "T_Stream"
        Me.T_Stream.RowCount = 3
        Me.T_Stream.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.T_Stream.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.T_Stream.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'Label18
        '
        Me.Label18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label18.Name = "Label18"
        '
        'time1
        '
        Me.time1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.time1.Name = "time1"
        '
        'SW2_lbl
        '
        Me.SW2_lbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SW2_lbl.Name = "SW2_lbl"
        '
        'RTB
        '
        Me.RTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTB.Name = "RTB"
        Me.RTB.ReadOnly = True
        Me.RTB.WordWrap = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SaveData_btn)
        Me.GroupBox2.Controls.Add(Me.LoadData_Btn)
        Me.GroupBox2.Controls.Add(Me.ClearData_Btn)
        Me.GroupBox2.Controls.Add(Me.ClearDataBtn2)
        Me.GroupBox2.Controls.Add(Me.DGVShow_Btn)
        Me.GroupBox2.Controls.Add(Me.DGV_Panel)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(233, 250)
        Me.GroupBox2.Text = "Data"
        '
        'SaveData_btn
        '
        Me.SaveData_btn.Location = New System.Drawing.Point(4, 18)
        Me.SaveData_btn.Name = "SaveData_btn"
        Me.SaveData_btn.Size = New System.Drawing.Size(73, 26)
        Me.SaveData_btn.Text = "Save"
        Me.SaveData_btn.UseVisualStyleBackColor = True
        '
        'LoadData_Btn
        '
        Me.LoadData_Btn.Location = New System.Drawing.Point(79, 18)
        Me.LoadData_Btn.Name = "LoadData_Btn"
        Me.LoadData_Btn.Size = New System.Drawing.Size(73, 26)
        Me.LoadData_Btn.Text = "Load"
        Me.LoadData_Btn.UseVisualStyleBackColor = True
        '
        'ClearData_Btn
        '
        Me.ClearData_Btn.Location = New System.Drawing.Point(154, 18)
        Me.ClearData_Btn.Name = "ClearData_Btn"
        Me.ClearData_Btn.Size = New System.Drawing.Size(73, 26)
        Me.ClearData_Btn.Text = "Clear"
        Me.ClearData_Btn.UseVisualStyleBackColor = True
        '
        'ClearDataBtn2
        '
        Me.ClearDataBtn2.Location = New System.Drawing.Point(4, 46)
        Me.ClearDataBtn2.Name = "ClearDataBtn2"
        Me.ClearDataBtn2.Size = New System.Drawing.Size(73, 26)
        Me.ClearDataBtn2.Text = "Clear all"
        Me.ClearDataBtn2.UseVisualStyleBackColor = True
        '
        'DGVShow_Btn
        '
        Me.DGVShow_Btn.Location = New System.Drawing.Point(79, 46)
        Me.DGVShow_Btn.Name = "DGVShow_Btn"
        Me.DGVShow_Btn.Size = New System.Drawing.Size(73, 26)
        Me.DGVShow_Btn.Text = "Show"
        Me.DGVShow_Btn.UseVisualStyleBackColor = True
        '
        'DGV_Panel
        '
        Me.DGV_Panel.Controls.Add(Me.tpDGV)
        Me.DGV_Panel.Location = New System.Drawing.Point(4, 76)
        Me.DGV_Panel.Name = "DGV_Panel"
        Me.DGV_Panel.Size = New System.Drawing.Size(225, 168)
        Me.DGV_Panel.Visible = False
        '
        'tpDGV
        '
        Me.tpDGV.AllowUserToAddRows = False
        Me.tpDGV.AllowUserToDeleteRows = False
        Me.tpDGV.DataSource = Me.LogsBindingSource
        Me.tpDGV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpDGV.Name = "tpDGV"
        Me.tpDGV.ReadOnly = True
        Me.tpDGV.RowHeadersVisible = False
        '
        'TwindsBox
        '
        Me.TwindsBox.Controls.Add(Me.TwindsDGV)
        Me.TwindsBox.Controls.Add(Me.WindsExportBtn)
        Me.TwindsBox.Name = "TwindsBox"
        Me.TwindsBox.Size = New System.Drawing.Size(165, 200)
        Me.TwindsBox.Text = "Winds"
        '
        'TwindsDGV
        '
        Me.TwindsDGV.AllowUserToAddRows = False
        Me.TwindsDGV.AllowUserToDeleteRows = False
        Me.TwindsDGV.AutoGenerateColumns = False
        Me.TwindsDGV.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TwindsDGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.D_alt, Me.D_spd, Me.D_dir})
        Me.TwindsDGV.DataSource = Me.TeamWindsBS
        Me.TwindsDGV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TwindsDGV.Name = "TwindsDGV"
        Me.TwindsDGV.ReadOnly = True
        Me.TwindsDGV.RowHeadersVisible = False
        '
        'D_alt
        '
        Me.D_alt.DataPropertyName = "Alt"
        Me.D_alt.HeaderText = "Alt"
        Me.D_alt.Name = "D_alt"
        '
        'D_spd
        '
        Me.D_spd.DataPropertyName = "Spd"
        Me.D_spd.HeaderText = "Spd"
        Me.D_spd.Name = "D_spd"
        '
        'D_dir
        '
        Me.D_dir.DataPropertyName = "Dir"
        Me.D_dir.HeaderText = "Dir"
        Me.D_dir.Name = "D_dir"
        '
        'WindsExportBtn
        '
        Me.WindsExportBtn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WindsExportBtn.Name = "WindsExportBtn"
        Me.WindsExportBtn.Text = "Export to winds"
        Me.WindsExportBtn.UseVisualStyleBackColor = True
        '
        'TrackingFrm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", Global.Tracking.My.MySettings.Default, "Location", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "TrackingFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Tracking"
        CType(Me.DS1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Windreading1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TeamWindsBS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LogsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDGV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackedDGV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tpDGV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TwindsDGV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dLoad, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.drawSec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IgnoreHrs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimeOut_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjTrackLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.projectedLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CrewDotSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.MainFLP.ResumeLayout(False)
        Me.T_Pilots.ResumeLayout(False)
        Me.T_Buttons.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.SettingsP.ResumeLayout(False)
        Me.T_Settings.ResumeLayout(False)
        Me.StreamP.ResumeLayout(False)
        Me.T_Stream.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.DGV_Panel.ResumeLayout(False)
        Me.TwindsBox.ResumeLayout(False)
        Me.T_Alt.ResumeLayout(False)
        Me.T_Hdg.ResumeLayout(False)
        Me.T_Spd.ResumeLayout(False)
        Me.T_WpName.ResumeLayout(False)
        Me.T_WpBrg.ResumeLayout(False)
        Me.T_WpDtg.ResumeLayout(False)
        Me.T_WpETE.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ETE_data As System.Windows.Forms.Label
    Friend WithEvents DTG_data As System.Windows.Forms.Label
    Friend WithEvents DTG_lbl As System.Windows.Forms.Label
    Friend WithEvents tpDGV As System.Windows.Forms.DataGridView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dLoad As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HideBtn As System.Windows.Forms.Button
    Friend WithEvents TrackedDGV As System.Windows.Forms.DataGridView
    Friend WithEvents GetDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents addRow_Btn As System.Windows.Forms.Button
    Friend WithEvents RTB As System.Windows.Forms.RichTextBox
    Friend WithEvents NameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClearAll_Btn As System.Windows.Forms.Button
    Friend WithEvents delRow_Btn As System.Windows.Forms.Button
    Friend WithEvents SettingsP As System.Windows.Forms.GroupBox
    Friend WithEvents ShowData_Btn As System.Windows.Forms.Button
    Friend WithEvents btnDGV As System.Windows.Forms.DataGridView
    Friend WithEvents Pilot2DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PilotSel As System.Windows.Forms.CheckBox
    Friend WithEvents ProjTrackLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents IdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Pilot2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Testing_CB As OnOFF.onOffBTN
    Friend WithEvents filterDGV As System.Windows.Forms.DataGridView
    Friend WithEvents EditList_Btn As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PauseB As OnOFF.onOffBTN
    Friend WithEvents displayOptions_Btn As System.Windows.Forms.Button
    Friend WithEvents wptData_btn As OnOFF.onOffBTN
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents t3 As System.Windows.Forms.Label
    Friend WithEvents t2 As System.Windows.Forms.Label
    Friend WithEvents VersionLBL As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents DGV_Panel As System.Windows.Forms.Panel
    Friend WithEvents T_Settings As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents drawSec As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TimerDraw As System.Windows.Forms.Timer
    Friend WithEvents trackProj_Btn As System.Windows.Forms.Button
    Friend WithEvents showTrack_Btn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents projectedLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents DS1 As Tracking.DS1
    Friend WithEvents TeamBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents T_TestingJunk As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SaveData_btn As System.Windows.Forms.Button
End Class
