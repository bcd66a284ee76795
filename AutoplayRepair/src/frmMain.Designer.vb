<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.panel_autoplay = New System.Windows.Forms.Panel
        Me.cTab = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.panel_about = New System.Windows.Forms.Panel
        Me.panel_disable = New System.Windows.Forms.Panel
        Me.cmd_panel_disable_Default = New System.Windows.Forms.Button
        Me.cmd_panel_disable_Apply = New System.Windows.Forms.Button
        Me.LV = New System.Windows.Forms.ListView
        Me.panel_backup = New System.Windows.Forms.Panel
        Me.panel_autorun = New System.Windows.Forms.Panel
        Me.TV = New System.Windows.Forms.TreeView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LL_Settings = New System.Windows.Forms.LinkLabel
        Me.LL_Autoplay = New System.Windows.Forms.LinkLabel
        Me.LL_About = New System.Windows.Forms.LinkLabel
        Me.LL_Backup = New System.Windows.Forms.LinkLabel
        Me.LL_Autorun = New System.Windows.Forms.LinkLabel
        Me.LL_Disable = New System.Windows.Forms.LinkLabel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblHead = New System.Windows.Forms.Label
        Me.lblTasks = New System.Windows.Forms.Label
        Me.lblDetails = New System.Windows.Forms.Label
        Me.panel_settings = New System.Windows.Forms.Panel
        Me.gbxUpdate = New System.Windows.Forms.GroupBox
        Me.chxUpdate = New System.Windows.Forms.CheckBox
        Me.gbxLanguage = New System.Windows.Forms.GroupBox
        Me.cmdEditLanguage = New System.Windows.Forms.Button
        Me.llAuthorWWW = New System.Windows.Forms.LinkLabel
        Me.llAuthorMail = New System.Windows.Forms.LinkLabel
        Me.lblAuthorLocation = New System.Windows.Forms.Label
        Me.lblAuthorName = New System.Windows.Forms.Label
        Me.cmdApplyLanguage = New System.Windows.Forms.Button
        Me.cbLanguages = New System.Windows.Forms.ComboBox
        Me.panel_autoplay.SuspendLayout()
        Me.cTab.SuspendLayout()
        Me.panel_disable.SuspendLayout()
        Me.panel_autorun.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.panel_settings.SuspendLayout()
        Me.gbxUpdate.SuspendLayout()
        Me.gbxLanguage.SuspendLayout()
        Me.SuspendLayout()
        '
        'panel_autoplay
        '
        Me.panel_autoplay.Controls.Add(Me.cTab)
        Me.panel_autoplay.Location = New System.Drawing.Point(200, 32)
        Me.panel_autoplay.Name = "panel_autoplay"
        Me.panel_autoplay.Size = New System.Drawing.Size(432, 384)
        Me.panel_autoplay.TabIndex = 1
        '
        'cTab
        '
        Me.cTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTab.Controls.Add(Me.TabPage1)
        Me.cTab.Controls.Add(Me.TabPage2)
        Me.cTab.Controls.Add(Me.TabPage3)
        Me.cTab.Controls.Add(Me.TabPage4)
        Me.cTab.Controls.Add(Me.TabPage5)
        Me.cTab.Controls.Add(Me.TabPage6)
        Me.cTab.Controls.Add(Me.TabPage7)
        Me.cTab.Controls.Add(Me.TabPage8)
        Me.cTab.Location = New System.Drawing.Point(8, 32)
        Me.cTab.Multiline = True
        Me.cTab.Name = "cTab"
        Me.cTab.SelectedIndex = 0
        Me.cTab.Size = New System.Drawing.Size(416, 344)
        Me.cTab.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.cTab.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 40)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(408, 300)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 40)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(408, 300)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 40)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(408, 300)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 40)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(408, 300)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 40)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(408, 300)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Location = New System.Drawing.Point(4, 40)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(408, 300)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Location = New System.Drawing.Point(4, 40)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(408, 300)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "TabPage7"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TabPage8
        '
        Me.TabPage8.Location = New System.Drawing.Point(4, 40)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(408, 300)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "TabPage8"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'panel_about
        '
        Me.panel_about.Location = New System.Drawing.Point(640, 288)
        Me.panel_about.Name = "panel_about"
        Me.panel_about.Size = New System.Drawing.Size(72, 24)
        Me.panel_about.TabIndex = 1
        '
        'panel_disable
        '
        Me.panel_disable.Controls.Add(Me.cmd_panel_disable_Default)
        Me.panel_disable.Controls.Add(Me.cmd_panel_disable_Apply)
        Me.panel_disable.Controls.Add(Me.LV)
        Me.panel_disable.Location = New System.Drawing.Point(640, 16)
        Me.panel_disable.Name = "panel_disable"
        Me.panel_disable.Size = New System.Drawing.Size(232, 152)
        Me.panel_disable.TabIndex = 1
        '
        'cmd_panel_disable_Default
        '
        Me.cmd_panel_disable_Default.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmd_panel_disable_Default.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd_panel_disable_Default.Location = New System.Drawing.Point(88, 120)
        Me.cmd_panel_disable_Default.Name = "cmd_panel_disable_Default"
        Me.cmd_panel_disable_Default.Size = New System.Drawing.Size(72, 24)
        Me.cmd_panel_disable_Default.TabIndex = 2
        Me.cmd_panel_disable_Default.Text = "Default"
        Me.cmd_panel_disable_Default.UseVisualStyleBackColor = True
        '
        'cmd_panel_disable_Apply
        '
        Me.cmd_panel_disable_Apply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmd_panel_disable_Apply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd_panel_disable_Apply.Location = New System.Drawing.Point(8, 120)
        Me.cmd_panel_disable_Apply.Name = "cmd_panel_disable_Apply"
        Me.cmd_panel_disable_Apply.Size = New System.Drawing.Size(72, 24)
        Me.cmd_panel_disable_Apply.TabIndex = 1
        Me.cmd_panel_disable_Apply.Text = "Apply"
        Me.cmd_panel_disable_Apply.UseVisualStyleBackColor = True
        '
        'LV
        '
        Me.LV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LV.CheckBoxes = True
        Me.LV.Location = New System.Drawing.Point(8, 32)
        Me.LV.MultiSelect = False
        Me.LV.Name = "LV"
        Me.LV.Size = New System.Drawing.Size(216, 80)
        Me.LV.TabIndex = 0
        Me.LV.UseCompatibleStateImageBehavior = False
        Me.LV.View = System.Windows.Forms.View.List
        '
        'panel_backup
        '
        Me.panel_backup.Location = New System.Drawing.Point(720, 288)
        Me.panel_backup.Name = "panel_backup"
        Me.panel_backup.Size = New System.Drawing.Size(72, 24)
        Me.panel_backup.TabIndex = 1
        '
        'panel_autorun
        '
        Me.panel_autorun.Controls.Add(Me.TV)
        Me.panel_autorun.Location = New System.Drawing.Point(640, 176)
        Me.panel_autorun.Name = "panel_autorun"
        Me.panel_autorun.Size = New System.Drawing.Size(232, 100)
        Me.panel_autorun.TabIndex = 1
        '
        'TV
        '
        Me.TV.AllowDrop = True
        Me.TV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TV.CheckBoxes = True
        Me.TV.FullRowSelect = True
        Me.TV.HideSelection = False
        Me.TV.Indent = 16
        Me.TV.ItemHeight = 18
        Me.TV.Location = New System.Drawing.Point(8, 32)
        Me.TV.Name = "TV"
        Me.TV.ShowLines = False
        Me.TV.ShowPlusMinus = False
        Me.TV.ShowRootLines = False
        Me.TV.Size = New System.Drawing.Size(216, 56)
        Me.TV.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Location = New System.Drawing.Point(24, 248)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(152, 168)
        Me.Panel2.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.LL_Settings)
        Me.Panel1.Controls.Add(Me.LL_Autoplay)
        Me.Panel1.Controls.Add(Me.LL_About)
        Me.Panel1.Controls.Add(Me.LL_Backup)
        Me.Panel1.Controls.Add(Me.LL_Autorun)
        Me.Panel1.Controls.Add(Me.LL_Disable)
        Me.Panel1.Location = New System.Drawing.Point(24, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(152, 160)
        Me.Panel1.TabIndex = 0
        '
        'LL_Settings
        '
        Me.LL_Settings.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Settings.AutoSize = True
        Me.LL_Settings.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LL_Settings.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Settings.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_Settings.Location = New System.Drawing.Point(32, 108)
        Me.LL_Settings.Name = "LL_Settings"
        Me.LL_Settings.Size = New System.Drawing.Size(46, 13)
        Me.LL_Settings.TabIndex = 5
        Me.LL_Settings.TabStop = True
        Me.LL_Settings.Text = "Settings"
        '
        'LL_Autoplay
        '
        Me.LL_Autoplay.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Autoplay.AutoSize = True
        Me.LL_Autoplay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LL_Autoplay.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Autoplay.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_Autoplay.Location = New System.Drawing.Point(32, 12)
        Me.LL_Autoplay.Name = "LL_Autoplay"
        Me.LL_Autoplay.Size = New System.Drawing.Size(95, 13)
        Me.LL_Autoplay.TabIndex = 0
        Me.LL_Autoplay.TabStop = True
        Me.LL_Autoplay.Text = "Autoplay Manager"
        '
        'LL_About
        '
        Me.LL_About.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_About.AutoSize = True
        Me.LL_About.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LL_About.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_About.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_About.Location = New System.Drawing.Point(32, 132)
        Me.LL_About.Name = "LL_About"
        Me.LL_About.Size = New System.Drawing.Size(36, 13)
        Me.LL_About.TabIndex = 4
        Me.LL_About.TabStop = True
        Me.LL_About.Text = "About"
        '
        'LL_Backup
        '
        Me.LL_Backup.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Backup.AutoSize = True
        Me.LL_Backup.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LL_Backup.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Backup.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_Backup.Location = New System.Drawing.Point(32, 84)
        Me.LL_Backup.Name = "LL_Backup"
        Me.LL_Backup.Size = New System.Drawing.Size(82, 13)
        Me.LL_Backup.TabIndex = 3
        Me.LL_Backup.TabStop = True
        Me.LL_Backup.Text = "Restore Backup"
        '
        'LL_Autorun
        '
        Me.LL_Autorun.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Autorun.AutoSize = True
        Me.LL_Autorun.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LL_Autorun.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Autorun.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_Autorun.Location = New System.Drawing.Point(32, 60)
        Me.LL_Autorun.Name = "LL_Autorun"
        Me.LL_Autorun.Size = New System.Drawing.Size(88, 13)
        Me.LL_Autorun.TabIndex = 2
        Me.LL_Autorun.TabStop = True
        Me.LL_Autorun.Text = "Autorun Cleanup"
        '
        'LL_Disable
        '
        Me.LL_Disable.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Disable.AutoSize = True
        Me.LL_Disable.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LL_Disable.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Disable.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LL_Disable.Location = New System.Drawing.Point(32, 36)
        Me.LL_Disable.Name = "LL_Disable"
        Me.LL_Disable.Size = New System.Drawing.Size(87, 13)
        Me.LL_Disable.TabIndex = 1
        Me.LL_Disable.TabStop = True
        Me.LL_Disable.Text = "Disable Autoplay"
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'lblHead
        '
        Me.lblHead.BackColor = System.Drawing.Color.Transparent
        Me.lblHead.Location = New System.Drawing.Point(200, 0)
        Me.lblHead.Name = "lblHead"
        Me.lblHead.Size = New System.Drawing.Size(432, 32)
        Me.lblHead.TabIndex = 2
        '
        'lblTasks
        '
        Me.lblTasks.BackColor = System.Drawing.Color.Transparent
        Me.lblTasks.Location = New System.Drawing.Point(24, 24)
        Me.lblTasks.Name = "lblTasks"
        Me.lblTasks.Size = New System.Drawing.Size(152, 24)
        Me.lblTasks.TabIndex = 5
        '
        'lblDetails
        '
        Me.lblDetails.BackColor = System.Drawing.Color.Transparent
        Me.lblDetails.Location = New System.Drawing.Point(24, 224)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(152, 24)
        Me.lblDetails.TabIndex = 6
        '
        'panel_settings
        '
        Me.panel_settings.Controls.Add(Me.gbxUpdate)
        Me.panel_settings.Controls.Add(Me.gbxLanguage)
        Me.panel_settings.Location = New System.Drawing.Point(240, 424)
        Me.panel_settings.Name = "panel_settings"
        Me.panel_settings.Size = New System.Drawing.Size(384, 224)
        Me.panel_settings.TabIndex = 7
        '
        'gbxUpdate
        '
        Me.gbxUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxUpdate.BackColor = System.Drawing.Color.Transparent
        Me.gbxUpdate.Controls.Add(Me.chxUpdate)
        Me.gbxUpdate.Location = New System.Drawing.Point(8, 160)
        Me.gbxUpdate.Name = "gbxUpdate"
        Me.gbxUpdate.Size = New System.Drawing.Size(368, 56)
        Me.gbxUpdate.TabIndex = 1
        Me.gbxUpdate.TabStop = False
        Me.gbxUpdate.Text = "Auto Update"
        '
        'chxUpdate
        '
        Me.chxUpdate.AutoSize = True
        Me.chxUpdate.BackColor = System.Drawing.Color.Transparent
        Me.chxUpdate.Location = New System.Drawing.Point(16, 24)
        Me.chxUpdate.Name = "chxUpdate"
        Me.chxUpdate.Size = New System.Drawing.Size(171, 17)
        Me.chxUpdate.TabIndex = 0
        Me.chxUpdate.Text = "Check for Updates on start up"
        Me.chxUpdate.UseVisualStyleBackColor = False
        '
        'gbxLanguage
        '
        Me.gbxLanguage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbxLanguage.BackColor = System.Drawing.Color.Transparent
        Me.gbxLanguage.Controls.Add(Me.cmdEditLanguage)
        Me.gbxLanguage.Controls.Add(Me.llAuthorWWW)
        Me.gbxLanguage.Controls.Add(Me.llAuthorMail)
        Me.gbxLanguage.Controls.Add(Me.lblAuthorLocation)
        Me.gbxLanguage.Controls.Add(Me.lblAuthorName)
        Me.gbxLanguage.Controls.Add(Me.cmdApplyLanguage)
        Me.gbxLanguage.Controls.Add(Me.cbLanguages)
        Me.gbxLanguage.Location = New System.Drawing.Point(8, 32)
        Me.gbxLanguage.Name = "gbxLanguage"
        Me.gbxLanguage.Size = New System.Drawing.Size(368, 120)
        Me.gbxLanguage.TabIndex = 0
        Me.gbxLanguage.TabStop = False
        Me.gbxLanguage.Text = "Language"
        '
        'cmdEditLanguage
        '
        Me.cmdEditLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditLanguage.Enabled = False
        Me.cmdEditLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEditLanguage.Location = New System.Drawing.Point(280, 24)
        Me.cmdEditLanguage.Name = "cmdEditLanguage"
        Me.cmdEditLanguage.Size = New System.Drawing.Size(72, 21)
        Me.cmdEditLanguage.TabIndex = 2
        Me.cmdEditLanguage.Text = "Edit"
        Me.cmdEditLanguage.UseVisualStyleBackColor = True
        '
        'llAuthorWWW
        '
        Me.llAuthorWWW.ActiveLinkColor = System.Drawing.Color.Black
        Me.llAuthorWWW.AutoSize = True
        Me.llAuthorWWW.BackColor = System.Drawing.Color.Transparent
        Me.llAuthorWWW.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llAuthorWWW.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.llAuthorWWW.Location = New System.Drawing.Point(184, 88)
        Me.llAuthorWWW.Name = "llAuthorWWW"
        Me.llAuthorWWW.Size = New System.Drawing.Size(37, 13)
        Me.llAuthorWWW.TabIndex = 4
        Me.llAuthorWWW.TabStop = True
        Me.llAuthorWWW.Text = "WWW"
        '
        'llAuthorMail
        '
        Me.llAuthorMail.ActiveLinkColor = System.Drawing.Color.Black
        Me.llAuthorMail.AutoSize = True
        Me.llAuthorMail.BackColor = System.Drawing.Color.Transparent
        Me.llAuthorMail.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llAuthorMail.LinkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.llAuthorMail.Location = New System.Drawing.Point(184, 64)
        Me.llAuthorMail.Name = "llAuthorMail"
        Me.llAuthorMail.Size = New System.Drawing.Size(31, 13)
        Me.llAuthorMail.TabIndex = 3
        Me.llAuthorMail.TabStop = True
        Me.llAuthorMail.Text = "Email"
        '
        'lblAuthorLocation
        '
        Me.lblAuthorLocation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuthorLocation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAuthorLocation.Location = New System.Drawing.Point(16, 88)
        Me.lblAuthorLocation.Name = "lblAuthorLocation"
        Me.lblAuthorLocation.Size = New System.Drawing.Size(152, 13)
        Me.lblAuthorLocation.TabIndex = 7
        Me.lblAuthorLocation.Text = "Location"
        '
        'lblAuthorName
        '
        Me.lblAuthorName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAuthorName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblAuthorName.Location = New System.Drawing.Point(16, 64)
        Me.lblAuthorName.Name = "lblAuthorName"
        Me.lblAuthorName.Size = New System.Drawing.Size(152, 13)
        Me.lblAuthorName.TabIndex = 2
        Me.lblAuthorName.Text = "Name"
        '
        'cmdApplyLanguage
        '
        Me.cmdApplyLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApplyLanguage.Enabled = False
        Me.cmdApplyLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApplyLanguage.Location = New System.Drawing.Point(200, 24)
        Me.cmdApplyLanguage.Name = "cmdApplyLanguage"
        Me.cmdApplyLanguage.Size = New System.Drawing.Size(72, 21)
        Me.cmdApplyLanguage.TabIndex = 1
        Me.cmdApplyLanguage.Text = "Apply"
        Me.cmdApplyLanguage.UseVisualStyleBackColor = True
        '
        'cbLanguages
        '
        Me.cbLanguages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguages.FormattingEnabled = True
        Me.cbLanguages.Location = New System.Drawing.Point(16, 24)
        Me.cbLanguages.MaxDropDownItems = 20
        Me.cbLanguages.Name = "cbLanguages"
        Me.cbLanguages.Size = New System.Drawing.Size(176, 21)
        Me.cbLanguages.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(899, 659)
        Me.Controls.Add(Me.panel_settings)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.lblTasks)
        Me.Controls.Add(Me.lblHead)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.panel_backup)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panel_about)
        Me.Controls.Add(Me.panel_disable)
        Me.Controls.Add(Me.panel_autorun)
        Me.Controls.Add(Me.panel_autoplay)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Autoplay Repair"
        Me.panel_autoplay.ResumeLayout(False)
        Me.cTab.ResumeLayout(False)
        Me.panel_disable.ResumeLayout(False)
        Me.panel_autorun.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.panel_settings.ResumeLayout(False)
        Me.gbxUpdate.ResumeLayout(False)
        Me.gbxUpdate.PerformLayout()
        Me.gbxLanguage.ResumeLayout(False)
        Me.gbxLanguage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panel_autoplay As System.Windows.Forms.Panel
    Friend WithEvents panel_about As System.Windows.Forms.Panel
    Friend WithEvents panel_disable As System.Windows.Forms.Panel
    Friend WithEvents panel_backup As System.Windows.Forms.Panel
    Friend WithEvents panel_autorun As System.Windows.Forms.Panel
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents cmd_panel_disable_Default As System.Windows.Forms.Button
    Friend WithEvents cmd_panel_disable_Apply As System.Windows.Forms.Button
    Friend WithEvents LV As System.Windows.Forms.ListView
    Friend WithEvents cTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LL_Autoplay As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_About As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_Backup As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_Autorun As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_Disable As System.Windows.Forms.LinkLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblHead As System.Windows.Forms.Label
    Friend WithEvents lblTasks As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents panel_settings As System.Windows.Forms.Panel
    Friend WithEvents LL_Settings As System.Windows.Forms.LinkLabel
    Friend WithEvents gbxLanguage As System.Windows.Forms.GroupBox
    Friend WithEvents cbLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents cmdApplyLanguage As System.Windows.Forms.Button
    Friend WithEvents chxUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents gbxUpdate As System.Windows.Forms.GroupBox
    Friend WithEvents llAuthorWWW As System.Windows.Forms.LinkLabel
    Friend WithEvents llAuthorMail As System.Windows.Forms.LinkLabel
    Friend WithEvents lblAuthorName As System.Windows.Forms.Label
    Friend WithEvents lblAuthorLocation As System.Windows.Forms.Label
    Friend WithEvents cmdEditLanguage As System.Windows.Forms.Button

End Class
