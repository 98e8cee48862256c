Partial Class Frm_ScripGPIB
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_ScripGPIB))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tb_Script = New System.Windows.Forms.TextBox()
        Me.tb_Output = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_Run = New System.Windows.Forms.Button()
        Me.btn_Pause = New System.Windows.Forms.Button()
        Me.btn_Stop = New System.Windows.Forms.Button()
        Me.btn_Step = New System.Windows.Forms.Button()
        Me.btn_Cont = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveLoggAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PageSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintLoggToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DefaultSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDefaultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PauseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContinueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.IncreseSpeedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecreaseSpeedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearLoggToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DDispToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtreakpointBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WaitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutScriptVisaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmr_Run = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cb_TimeStamp = New System.Windows.Forms.CheckBox()
        Me.cb_BlackGreen = New System.Windows.Forms.CheckBox()
        Me.cb_ClearLogg = New System.Windows.Forms.CheckBox()
        Me.cb_GPIBRead = New System.Windows.Forms.CheckBox()
        Me.cb_GPIBWite = New System.Windows.Forms.CheckBox()
        Me.cb_TraceRow = New System.Windows.Forms.CheckBox()
        Me.cb_Execution = New System.Windows.Forms.CheckBox()
        Me.tb_Speed = New System.Windows.Forms.TextBox()
        Me.tmr_Wait = New System.Windows.Forms.Timer(Me.components)
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cb_NoScript = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cb_VisaAdr = New System.Windows.Forms.ComboBox()
        Me.btn_DeviceClear = New System.Windows.Forms.Button()
        Me.cb_ExclusiveLock = New System.Windows.Forms.CheckBox()
        Me.btn_Connect = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tb_TimeOut = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmb_EOL = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.bt_ConnExp = New System.Windows.Forms.Button()
        Me.btm_ComExp = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.tb_LineNumbers = New System.Windows.Forms.TextBox()
        Me.tmr_LineNumber = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cb_LessCheck = New System.Windows.Forms.CheckBox()
        Me.sc_ScripLog = New System.Windows.Forms.SplitContainer()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.sc_ScripLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sc_ScripLog.Panel1.SuspendLayout()
        Me.sc_ScripLog.Panel2.SuspendLayout()
        Me.sc_ScripLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Script - *untitled*"
        '
        'tb_Script
        '
        Me.tb_Script.AcceptsTab = True
        Me.tb_Script.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_Script.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Script.Location = New System.Drawing.Point(40, 25)
        Me.tb_Script.Multiline = True
        Me.tb_Script.Name = "tb_Script"
        Me.tb_Script.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tb_Script.Size = New System.Drawing.Size(771, 283)
        Me.tb_Script.TabIndex = 2
        Me.tb_Script.WordWrap = False
        '
        'tb_Output
        '
        Me.tb_Output.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_Output.BackColor = System.Drawing.Color.White
        Me.tb_Output.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Output.ForeColor = System.Drawing.Color.Black
        Me.tb_Output.Location = New System.Drawing.Point(-1, 25)
        Me.tb_Output.Multiline = True
        Me.tb_Output.Name = "tb_Output"
        Me.tb_Output.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tb_Output.Size = New System.Drawing.Size(812, 280)
        Me.tb_Output.TabIndex = 3
        Me.tb_Output.WordWrap = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Log Output"
        '
        'btn_Run
        '
        Me.btn_Run.Location = New System.Drawing.Point(24, 59)
        Me.btn_Run.Name = "btn_Run"
        Me.btn_Run.Size = New System.Drawing.Size(121, 23)
        Me.btn_Run.TabIndex = 5
        Me.btn_Run.Text = "Run"
        Me.btn_Run.UseVisualStyleBackColor = True
        '
        'btn_Pause
        '
        Me.btn_Pause.Enabled = False
        Me.btn_Pause.Location = New System.Drawing.Point(24, 88)
        Me.btn_Pause.Name = "btn_Pause"
        Me.btn_Pause.Size = New System.Drawing.Size(121, 23)
        Me.btn_Pause.TabIndex = 6
        Me.btn_Pause.Text = "Pause"
        Me.btn_Pause.UseVisualStyleBackColor = True
        '
        'btn_Stop
        '
        Me.btn_Stop.Enabled = False
        Me.btn_Stop.Location = New System.Drawing.Point(24, 175)
        Me.btn_Stop.Name = "btn_Stop"
        Me.btn_Stop.Size = New System.Drawing.Size(121, 23)
        Me.btn_Stop.TabIndex = 7
        Me.btn_Stop.Text = "Stop"
        Me.btn_Stop.UseVisualStyleBackColor = True
        '
        'btn_Step
        '
        Me.btn_Step.Location = New System.Drawing.Point(24, 146)
        Me.btn_Step.Name = "btn_Step"
        Me.btn_Step.Size = New System.Drawing.Size(121, 23)
        Me.btn_Step.TabIndex = 8
        Me.btn_Step.Text = "Step"
        Me.btn_Step.UseVisualStyleBackColor = True
        '
        'btn_Cont
        '
        Me.btn_Cont.Enabled = False
        Me.btn_Cont.Location = New System.Drawing.Point(24, 117)
        Me.btn_Cont.Name = "btn_Cont"
        Me.btn_Cont.Size = New System.Drawing.Size(121, 23)
        Me.btn_Cont.TabIndex = 9
        Me.btn_Cont.Text = "Continue"
        Me.btn_Cont.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.SettingsToolStripMenuItem, Me.ControlToolStripMenuItem, Me.InsertToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1025, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewScriptToolStripMenuItem, Me.ToolStripMenuItem1, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem1, Me.SaveLoggAsToolStripMenuItem, Me.ToolStripMenuItem2, Me.PageSetupToolStripMenuItem, Me.PrintToolStripMenuItem, Me.PrintLoggToolStripMenuItem, Me.ToolStripMenuItem3, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewScriptToolStripMenuItem
        '
        Me.NewScriptToolStripMenuItem.Name = "NewScriptToolStripMenuItem"
        Me.NewScriptToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewScriptToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.NewScriptToolStripMenuItem.Text = "New Script"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(225, 6)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.OpenToolStripMenuItem.Text = "Open..."
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveToolStripMenuItem.Text = "Save Script"
        '
        'SaveAsToolStripMenuItem1
        '
        Me.SaveAsToolStripMenuItem1.Name = "SaveAsToolStripMenuItem1"
        Me.SaveAsToolStripMenuItem1.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveAsToolStripMenuItem1.Size = New System.Drawing.Size(228, 22)
        Me.SaveAsToolStripMenuItem1.Text = "Save Script As..."
        '
        'SaveLoggAsToolStripMenuItem
        '
        Me.SaveLoggAsToolStripMenuItem.Name = "SaveLoggAsToolStripMenuItem"
        Me.SaveLoggAsToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.SaveLoggAsToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.SaveLoggAsToolStripMenuItem.Text = "Save Logg As..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(225, 6)
        '
        'PageSetupToolStripMenuItem
        '
        Me.PageSetupToolStripMenuItem.Name = "PageSetupToolStripMenuItem"
        Me.PageSetupToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.PageSetupToolStripMenuItem.Text = "Page Setup..."
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.PrintToolStripMenuItem.Text = "Print Script..."
        '
        'PrintLoggToolStripMenuItem
        '
        Me.PrintLoggToolStripMenuItem.Name = "PrintLoggToolStripMenuItem"
        Me.PrintLoggToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintLoggToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.PrintLoggToolStripMenuItem.Text = "Print Log..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(225, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(228, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.ToolStripMenuItem6, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripMenuItem4, Me.SelectAllToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(161, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(161, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadSettingsToolStripMenuItem, Me.SaveSettingsToolStripMenuItem, Me.ToolStripSeparator1, Me.DefaultSettingsToolStripMenuItem, Me.SaveDefaultsToolStripMenuItem})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'LoadSettingsToolStripMenuItem
        '
        Me.LoadSettingsToolStripMenuItem.Name = "LoadSettingsToolStripMenuItem"
        Me.LoadSettingsToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.LoadSettingsToolStripMenuItem.Text = "Load settings..."
        '
        'SaveSettingsToolStripMenuItem
        '
        Me.SaveSettingsToolStripMenuItem.Name = "SaveSettingsToolStripMenuItem"
        Me.SaveSettingsToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.SaveSettingsToolStripMenuItem.Text = "Save settings..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(153, 6)
        '
        'DefaultSettingsToolStripMenuItem
        '
        Me.DefaultSettingsToolStripMenuItem.Name = "DefaultSettingsToolStripMenuItem"
        Me.DefaultSettingsToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.DefaultSettingsToolStripMenuItem.Text = "Default settings"
        '
        'SaveDefaultsToolStripMenuItem
        '
        Me.SaveDefaultsToolStripMenuItem.Name = "SaveDefaultsToolStripMenuItem"
        Me.SaveDefaultsToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.SaveDefaultsToolStripMenuItem.Text = "Save Defaults"
        '
        'ControlToolStripMenuItem
        '
        Me.ControlToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RunToolStripMenuItem, Me.PauseToolStripMenuItem, Me.ContinueToolStripMenuItem, Me.StepToolStripMenuItem, Me.StopToolStripMenuItem, Me.ToolStripMenuItem5, Me.IncreseSpeedToolStripMenuItem, Me.DecreaseSpeedToolStripMenuItem, Me.ToolStripMenuItem7, Me.ClearLoggToolStripMenuItem})
        Me.ControlToolStripMenuItem.Name = "ControlToolStripMenuItem"
        Me.ControlToolStripMenuItem.Size = New System.Drawing.Size(59, 20)
        Me.ControlToolStripMenuItem.Text = "Control"
        '
        'RunToolStripMenuItem
        '
        Me.RunToolStripMenuItem.Name = "RunToolStripMenuItem"
        Me.RunToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.RunToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.RunToolStripMenuItem.Text = "Run"
        '
        'PauseToolStripMenuItem
        '
        Me.PauseToolStripMenuItem.Enabled = False
        Me.PauseToolStripMenuItem.Name = "PauseToolStripMenuItem"
        Me.PauseToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.PauseToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.PauseToolStripMenuItem.Text = "Pause"
        '
        'ContinueToolStripMenuItem
        '
        Me.ContinueToolStripMenuItem.Enabled = False
        Me.ContinueToolStripMenuItem.Name = "ContinueToolStripMenuItem"
        Me.ContinueToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.ContinueToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.ContinueToolStripMenuItem.Text = "Continue"
        '
        'StepToolStripMenuItem
        '
        Me.StepToolStripMenuItem.Name = "StepToolStripMenuItem"
        Me.StepToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.StepToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.StepToolStripMenuItem.Text = "Step"
        '
        'StopToolStripMenuItem
        '
        Me.StopToolStripMenuItem.Enabled = False
        Me.StopToolStripMenuItem.Name = "StopToolStripMenuItem"
        Me.StopToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        Me.StopToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.StopToolStripMenuItem.Text = "Stop"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(178, 6)
        '
        'IncreseSpeedToolStripMenuItem
        '
        Me.IncreseSpeedToolStripMenuItem.Name = "IncreseSpeedToolStripMenuItem"
        Me.IncreseSpeedToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.IncreseSpeedToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.IncreseSpeedToolStripMenuItem.Text = "Increase Speed"
        '
        'DecreaseSpeedToolStripMenuItem
        '
        Me.DecreaseSpeedToolStripMenuItem.Name = "DecreaseSpeedToolStripMenuItem"
        Me.DecreaseSpeedToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F10
        Me.DecreaseSpeedToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.DecreaseSpeedToolStripMenuItem.Text = "Decrease Speed"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(178, 6)
        '
        'ClearLoggToolStripMenuItem
        '
        Me.ClearLoggToolStripMenuItem.Name = "ClearLoggToolStripMenuItem"
        Me.ClearLoggToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.ClearLoggToolStripMenuItem.Text = "Clear Log"
        '
        'InsertToolStripMenuItem
        '
        Me.InsertToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommentToolStripMenuItem, Me.OutToolStripMenuItem, Me.InToolStripMenuItem, Me.DDispToolStripMenuItem, Me.LoopToolStripMenuItem, Me.NextToolStripMenuItem, Me.LogToolStripMenuItem, Me.BtreakpointBToolStripMenuItem, Me.WaitToolStripMenuItem, Me.VisaToolStripMenuItem})
        Me.InsertToolStripMenuItem.Name = "InsertToolStripMenuItem"
        Me.InsertToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D0), System.Windows.Forms.Keys)
        Me.InsertToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.InsertToolStripMenuItem.Text = "Insert"
        '
        'CommentToolStripMenuItem
        '
        Me.CommentToolStripMenuItem.Name = "CommentToolStripMenuItem"
        Me.CommentToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.CommentToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.CommentToolStripMenuItem.Text = "Comment (//)"
        '
        'OutToolStripMenuItem
        '
        Me.OutToolStripMenuItem.Name = "OutToolStripMenuItem"
        Me.OutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.OutToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.OutToolStripMenuItem.Text = "Out"
        '
        'InToolStripMenuItem
        '
        Me.InToolStripMenuItem.Name = "InToolStripMenuItem"
        Me.InToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.InToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.InToolStripMenuItem.Text = "In"
        '
        'DDispToolStripMenuItem
        '
        Me.DDispToolStripMenuItem.Name = "DDispToolStripMenuItem"
        Me.DDispToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D4), System.Windows.Forms.Keys)
        Me.DDispToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.DDispToolStripMenuItem.Text = "Disp"
        '
        'LoopToolStripMenuItem
        '
        Me.LoopToolStripMenuItem.Name = "LoopToolStripMenuItem"
        Me.LoopToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D5), System.Windows.Forms.Keys)
        Me.LoopToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.LoopToolStripMenuItem.Text = "Loop"
        '
        'NextToolStripMenuItem
        '
        Me.NextToolStripMenuItem.Name = "NextToolStripMenuItem"
        Me.NextToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D6), System.Windows.Forms.Keys)
        Me.NextToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.NextToolStripMenuItem.Text = "Next"
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D7), System.Windows.Forms.Keys)
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.LogToolStripMenuItem.Text = "Log"
        '
        'BtreakpointBToolStripMenuItem
        '
        Me.BtreakpointBToolStripMenuItem.Name = "BtreakpointBToolStripMenuItem"
        Me.BtreakpointBToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D8), System.Windows.Forms.Keys)
        Me.BtreakpointBToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.BtreakpointBToolStripMenuItem.Text = "Btreakpoint (*B)"
        '
        'WaitToolStripMenuItem
        '
        Me.WaitToolStripMenuItem.Name = "WaitToolStripMenuItem"
        Me.WaitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D9), System.Windows.Forms.Keys)
        Me.WaitToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.WaitToolStripMenuItem.Text = "Wait"
        '
        'VisaToolStripMenuItem
        '
        Me.VisaToolStripMenuItem.Name = "VisaToolStripMenuItem"
        Me.VisaToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D0), System.Windows.Forms.Keys)
        Me.VisaToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.VisaToolStripMenuItem.Text = "Visa"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewHelpToolStripMenuItem, Me.ToolStripMenuItem8, Me.AboutScriptVisaToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ViewHelpToolStripMenuItem
        '
        Me.ViewHelpToolStripMenuItem.Name = "ViewHelpToolStripMenuItem"
        Me.ViewHelpToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.ViewHelpToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ViewHelpToolStripMenuItem.Text = "View Help..."
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(179, 6)
        '
        'AboutScriptVisaToolStripMenuItem
        '
        Me.AboutScriptVisaToolStripMenuItem.Name = "AboutScriptVisaToolStripMenuItem"
        Me.AboutScriptVisaToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.AboutScriptVisaToolStripMenuItem.Text = "About ScriptVisa..."
        '
        'tmr_Run
        '
        Me.tmr_Run.Interval = c_Speed
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(2, 250)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Speed (ms):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(115, 173)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 14
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cb_TimeStamp)
        Me.GroupBox1.Controls.Add(Me.cb_BlackGreen)
        Me.GroupBox1.Controls.Add(Me.cb_ClearLogg)
        Me.GroupBox1.Controls.Add(Me.cb_GPIBRead)
        Me.GroupBox1.Controls.Add(Me.cb_GPIBWite)
        Me.GroupBox1.Controls.Add(Me.cb_TraceRow)
        Me.GroupBox1.Controls.Add(Me.cb_Execution)
        Me.GroupBox1.Location = New System.Drawing.Point(844, 426)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(165, 216)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Log"
        '
        'cb_TimeStamp
        '
        Me.cb_TimeStamp.AutoSize = True
        Me.cb_TimeStamp.Checked = True
        Me.cb_TimeStamp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_TimeStamp.Location = New System.Drawing.Point(30, 112)
        Me.cb_TimeStamp.Name = "cb_TimeStamp"
        Me.cb_TimeStamp.Size = New System.Drawing.Size(80, 17)
        Me.cb_TimeStamp.TabIndex = 6
        Me.cb_TimeStamp.Text = "Time stamp"
        Me.cb_TimeStamp.UseVisualStyleBackColor = True
        '
        'cb_BlackGreen
        '
        Me.cb_BlackGreen.AutoSize = True
        Me.cb_BlackGreen.Location = New System.Drawing.Point(30, 178)
        Me.cb_BlackGreen.Name = "cb_BlackGreen"
        Me.cb_BlackGreen.Size = New System.Drawing.Size(87, 17)
        Me.cb_BlackGreen.TabIndex = 5
        Me.cb_BlackGreen.Text = "Black/Green"
        Me.cb_BlackGreen.UseVisualStyleBackColor = True
        '
        'cb_ClearLogg
        '
        Me.cb_ClearLogg.AutoSize = True
        Me.cb_ClearLogg.Checked = True
        Me.cb_ClearLogg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_ClearLogg.Location = New System.Drawing.Point(30, 154)
        Me.cb_ClearLogg.Name = "cb_ClearLogg"
        Me.cb_ClearLogg.Size = New System.Drawing.Size(77, 17)
        Me.cb_ClearLogg.TabIndex = 4
        Me.cb_ClearLogg.Text = "Clear Logg"
        Me.cb_ClearLogg.UseVisualStyleBackColor = True
        '
        'cb_GPIBRead
        '
        Me.cb_GPIBRead.AutoSize = True
        Me.cb_GPIBRead.Checked = True
        Me.cb_GPIBRead.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_GPIBRead.Location = New System.Drawing.Point(30, 88)
        Me.cb_GPIBRead.Name = "cb_GPIBRead"
        Me.cb_GPIBRead.Size = New System.Drawing.Size(79, 17)
        Me.cb_GPIBRead.TabIndex = 3
        Me.cb_GPIBRead.Text = "VISA Read"
        Me.cb_GPIBRead.UseVisualStyleBackColor = True
        '
        'cb_GPIBWite
        '
        Me.cb_GPIBWite.AutoSize = True
        Me.cb_GPIBWite.Location = New System.Drawing.Point(30, 65)
        Me.cb_GPIBWite.Name = "cb_GPIBWite"
        Me.cb_GPIBWite.Size = New System.Drawing.Size(78, 17)
        Me.cb_GPIBWite.TabIndex = 2
        Me.cb_GPIBWite.Text = "VISA Write"
        Me.cb_GPIBWite.UseVisualStyleBackColor = True
        '
        'cb_TraceRow
        '
        Me.cb_TraceRow.AutoSize = True
        Me.cb_TraceRow.Location = New System.Drawing.Point(30, 42)
        Me.cb_TraceRow.Name = "cb_TraceRow"
        Me.cb_TraceRow.Size = New System.Drawing.Size(74, 17)
        Me.cb_TraceRow.TabIndex = 1
        Me.cb_TraceRow.Text = "Trace row"
        Me.cb_TraceRow.UseVisualStyleBackColor = True
        '
        'cb_Execution
        '
        Me.cb_Execution.AutoSize = True
        Me.cb_Execution.Checked = True
        Me.cb_Execution.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_Execution.Location = New System.Drawing.Point(30, 19)
        Me.cb_Execution.Name = "cb_Execution"
        Me.cb_Execution.Size = New System.Drawing.Size(73, 17)
        Me.cb_Execution.TabIndex = 0
        Me.cb_Execution.Text = "Execution"
        Me.cb_Execution.UseVisualStyleBackColor = True
        '
        'tb_Speed
        '
        Me.tb_Speed.Location = New System.Drawing.Point(82, 247)
        Me.tb_Speed.Name = "tb_Speed"
        Me.tb_Speed.Size = New System.Drawing.Size(63, 20)
        Me.tb_Speed.TabIndex = 16
        Me.tb_Speed.Text = "10"
        Me.tb_Speed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PrintDialog1
        '
        Me.PrintDialog1.AllowCurrentPage = True
        Me.PrintDialog1.AllowSelection = True
        Me.PrintDialog1.AllowSomePages = True
        Me.PrintDialog1.UseEXDialog = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "VISA Address:"
        '
        'cb_NoScript
        '
        Me.cb_NoScript.AutoSize = True
        Me.cb_NoScript.Location = New System.Drawing.Point(6, 26)
        Me.cb_NoScript.Name = "cb_NoScript"
        Me.cb_NoScript.Size = New System.Drawing.Size(132, 17)
        Me.cb_NoScript.TabIndex = 19
        Me.cb_NoScript.Text = "Only Script Commands"
        Me.cb_NoScript.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cb_VisaAdr)
        Me.GroupBox2.Controls.Add(Me.btn_DeviceClear)
        Me.GroupBox2.Controls.Add(Me.cb_ExclusiveLock)
        Me.GroupBox2.Controls.Add(Me.btn_Connect)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 27)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(670, 52)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        '
        'cb_VisaAdr
        '
        Me.cb_VisaAdr.FormattingEnabled = True
        Me.cb_VisaAdr.Location = New System.Drawing.Point(109, 16)
        Me.cb_VisaAdr.Name = "cb_VisaAdr"
        Me.cb_VisaAdr.Size = New System.Drawing.Size(246, 21)
        Me.cb_VisaAdr.TabIndex = 26
        '
        'btn_DeviceClear
        '
        Me.btn_DeviceClear.Enabled = False
        Me.btn_DeviceClear.Location = New System.Drawing.Point(567, 15)
        Me.btn_DeviceClear.Name = "btn_DeviceClear"
        Me.btn_DeviceClear.Size = New System.Drawing.Size(82, 23)
        Me.btn_DeviceClear.TabIndex = 25
        Me.btn_DeviceClear.Text = "Device Clear"
        Me.btn_DeviceClear.UseVisualStyleBackColor = True
        '
        'cb_ExclusiveLock
        '
        Me.cb_ExclusiveLock.AutoSize = True
        Me.cb_ExclusiveLock.Location = New System.Drawing.Point(454, 19)
        Me.cb_ExclusiveLock.Name = "cb_ExclusiveLock"
        Me.cb_ExclusiveLock.Size = New System.Drawing.Size(98, 17)
        Me.cb_ExclusiveLock.TabIndex = 25
        Me.cb_ExclusiveLock.Text = "Exclusive Lock"
        Me.cb_ExclusiveLock.UseVisualStyleBackColor = True
        '
        'btn_Connect
        '
        Me.btn_Connect.Location = New System.Drawing.Point(367, 16)
        Me.btn_Connect.Name = "btn_Connect"
        Me.btn_Connect.Size = New System.Drawing.Size(75, 23)
        Me.btn_Connect.TabIndex = 21
        Me.btn_Connect.Text = "Connect"
        Me.btn_Connect.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(2, 279)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Timeout (ms):"
        '
        'tb_TimeOut
        '
        Me.tb_TimeOut.Location = New System.Drawing.Point(82, 276)
        Me.tb_TimeOut.Name = "tb_TimeOut"
        Me.tb_TimeOut.Size = New System.Drawing.Size(63, 20)
        Me.tb_TimeOut.TabIndex = 22
        Me.tb_TimeOut.Text = "10000"
        Me.tb_TimeOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cmb_EOL)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.btn_Run)
        Me.GroupBox3.Controls.Add(Me.cb_NoScript)
        Me.GroupBox3.Controls.Add(Me.tb_TimeOut)
        Me.GroupBox3.Controls.Add(Me.btn_Pause)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.btn_Stop)
        Me.GroupBox3.Controls.Add(Me.btn_Step)
        Me.GroupBox3.Controls.Add(Me.tb_Speed)
        Me.GroupBox3.Controls.Add(Me.btn_Cont)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(844, 95)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(165, 312)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Run control"
        '
        'cmb_EOL
        '
        Me.cmb_EOL.FormattingEnabled = True
        Me.cmb_EOL.Items.AddRange(New Object() {"\n", "\r", "\r\n", "\n\r"})
        Me.cmb_EOL.Location = New System.Drawing.Point(82, 217)
        Me.cmb_EOL.Name = "cmb_EOL"
        Me.cmb_EOL.Size = New System.Drawing.Size(65, 21)
        Me.cmb_EOL.TabIndex = 24
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(2, 220)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(83, 13)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "EOL Sequence:"
        '
        'bt_ConnExp
        '
        Me.bt_ConnExp.Location = New System.Drawing.Point(25, 15)
        Me.bt_ConnExp.Name = "bt_ConnExp"
        Me.bt_ConnExp.Size = New System.Drawing.Size(105, 23)
        Me.bt_ConnExp.TabIndex = 22
        Me.bt_ConnExp.Text = "Connection Expert"
        Me.bt_ConnExp.UseVisualStyleBackColor = True
        '
        'btm_ComExp
        '
        Me.btm_ComExp.Location = New System.Drawing.Point(147, 15)
        Me.btm_ComExp.Name = "btm_ComExp"
        Me.btm_ComExp.Size = New System.Drawing.Size(97, 23)
        Me.btm_ComExp.TabIndex = 23
        Me.btm_ComExp.Text = "Command Expert"
        Me.btm_ComExp.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btm_ComExp)
        Me.GroupBox4.Controls.Add(Me.bt_ConnExp)
        Me.GroupBox4.Location = New System.Drawing.Point(736, 27)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(273, 52)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        '
        'tb_LineNumbers
        '
        Me.tb_LineNumbers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tb_LineNumbers.BackColor = System.Drawing.SystemColors.Menu
        Me.tb_LineNumbers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tb_LineNumbers.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_LineNumbers.Location = New System.Drawing.Point(-1, 25)
        Me.tb_LineNumbers.Multiline = True
        Me.tb_LineNumbers.Name = "tb_LineNumbers"
        Me.tb_LineNumbers.Size = New System.Drawing.Size(42, 266)
        Me.tb_LineNumbers.TabIndex = 26
        Me.tb_LineNumbers.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.cb_LessCheck)
        Me.GroupBox5.Location = New System.Drawing.Point(844, 658)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(165, 56)
        Me.GroupBox5.TabIndex = 27
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Error"
        '
        'cb_LessCheck
        '
        Me.cb_LessCheck.AutoSize = True
        Me.cb_LessCheck.Location = New System.Drawing.Point(24, 19)
        Me.cb_LessCheck.Name = "cb_LessCheck"
        Me.cb_LessCheck.Size = New System.Drawing.Size(81, 17)
        Me.cb_LessCheck.TabIndex = 0
        Me.cb_LessCheck.Text = "Less check"
        Me.cb_LessCheck.UseVisualStyleBackColor = True
        '
        'sc_ScripLog
        '
        Me.sc_ScripLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sc_ScripLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.sc_ScripLog.Location = New System.Drawing.Point(15, 95)
        Me.sc_ScripLog.Name = "sc_ScripLog"
        Me.sc_ScripLog.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'sc_ScripLog.Panel1
        '
        Me.sc_ScripLog.Panel1.AutoScroll = True
        Me.sc_ScripLog.Panel1.Controls.Add(Me.tb_Script)
        Me.sc_ScripLog.Panel1.Controls.Add(Me.tb_LineNumbers)
        Me.sc_ScripLog.Panel1.Controls.Add(Me.Label1)
        Me.sc_ScripLog.Panel1MinSize = 100
        '
        'sc_ScripLog.Panel2
        '
        Me.sc_ScripLog.Panel2.Controls.Add(Me.tb_Output)
        Me.sc_ScripLog.Panel2.Controls.Add(Me.Label2)
        Me.sc_ScripLog.Panel2MinSize = 100
        Me.sc_ScripLog.Size = New System.Drawing.Size(812, 619)
        Me.sc_ScripLog.SplitterDistance = 309
        Me.sc_ScripLog.TabIndex = 28
        '
        'Frm_ScripGPIB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1025, 736)
        Me.Controls.Add(Me.sc_ScripLog)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(1041, 775)
        Me.Name = "Frm_ScripGPIB"
        Me.Text = "ScriptVISA - A tool to send commands to instrument"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.sc_ScripLog.Panel1.ResumeLayout(False)
        Me.sc_ScripLog.Panel1.PerformLayout()
        Me.sc_ScripLog.Panel2.ResumeLayout(False)
        Me.sc_ScripLog.Panel2.PerformLayout()
        CType(Me.sc_ScripLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sc_ScripLog.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
