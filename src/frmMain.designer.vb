Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tsslRG900Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslCurrentShift As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslCoreStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSeparator2 As System.Windows.Forms.Label
    Friend WithEvents tmrInventoryColorUpdate As System.Windows.Forms.Timer
    Friend WithEvents btnMenuRecodeTag As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnMenuInitTag As System.Windows.Forms.Button
    Friend WithEvents btnMenuKillTag As System.Windows.Forms.Button
    Friend WithEvents btnMenuReadTag As System.Windows.Forms.Button
    Friend WithEvents tsslVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnMenu As System.Windows.Forms.Button
    Friend WithEvents cmsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMenuRewrite As System.Windows.Forms.Button
    Friend WithEvents tbcModes As System.Windows.Forms.TabControl
    Friend WithEvents tbpRecodeTags As System.Windows.Forms.TabPage
    Friend WithEvents tbcRecodeSteps As TabControl
    Friend WithEvents tabRecodeScanTag As TabPage
    Friend WithEvents lblRecodeScanTagTagID As Label
    Friend WithEvents btnRecodeScanTag As Button
    Friend WithEvents lblRecodeScanTagDescription As Label
    Friend WithEvents btnRecodeScanTagDoorCorrect As Button
    Friend WithEvents btnRecodeScanTagRecodeItem As Button
    Friend WithEvents tabRecodeEnterNew As TabPage
    Friend WithEvents btnRecodeWrite As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents btnRecodeCancel As Button
    Friend WithEvents lblRecodeNewItemNumDescription As Label
    Friend WithEvents txtRecodeNewManufacturingNumber As TextBox
    Friend WithEvents lsvRecodeRecords As ListView
    Friend WithEvents colRecodeTagId As ColumnHeader
    Friend WithEvents colRecodeRecodedTagId As ColumnHeader
    Friend WithEvents colRecodeStatus As ColumnHeader
    Friend WithEvents tbpKillTags As TabPage
    Friend WithEvents cbKillReasonCode As ComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents lblKillMessage As Label
    Friend WithEvents lblKillLastTagId As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents lblKillResult As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents tmrPoll As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents lblStationConfig As Label
    Friend WithEvents lstTags As ListBox
    Friend WithEvents lblCurrentEPC As Label
    Friend WithEvents lblCurrentUPC As Label
    Friend WithEvents lblRecodeEPC As Label
    Friend WithEvents lblRecodeUPC As Label
    Friend WithEvents txtRecodeUPC As TextBox
    Friend WithEvents cmbUserID As ComboBox
    Friend WithEvents cmbTankId As ComboBox
    Friend WithEvents lblKillEPC As Label
    Friend WithEvents lblKillUPC As Label
    Friend WithEvents lblTagsRead As Label
    Friend WithEvents lblTagsSent As Label
    Friend WithEvents UltraLabel54 As Label
    Friend WithEvents btnInitTag As Button
    Friend WithEvents btnRevertTag As Button
    Friend WithEvents optConnection_DIRECT As RadioButton
    Friend WithEvents optConnection_INDIRECT As RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tsslVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslCurrentShift = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslRG900Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslCoreStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrInventoryColorUpdate = New System.Windows.Forms.Timer(Me._components)
        Me.tmrPoll = New System.Windows.Forms.Timer(Me._components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnMenuRecodeTag = New System.Windows.Forms.Button()
        Me.btnMenuKillTag = New System.Windows.Forms.Button()
        Me.btnMenuInitTag = New System.Windows.Forms.Button()
        Me.btnMenuReadTag = New System.Windows.Forms.Button()
        Me.btnMenuRewrite = New System.Windows.Forms.Button()
        Me.btnMenu = New System.Windows.Forms.Button()
        Me.cmsMenu = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblStationConfig = New System.Windows.Forms.Label()
        Me.tbcModes = New System.Windows.Forms.TabControl()
        Me.tbpRecodeTags = New System.Windows.Forms.TabPage()
        Me.tbcRecodeSteps = New System.Windows.Forms.TabControl()
        Me.tabRecodeScanTag = New System.Windows.Forms.TabPage()
        Me.lblRecodeScanTagTagID = New System.Windows.Forms.Label()
        Me.lblRecodeScanTagDescription = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblCurrentEPC = New System.Windows.Forms.Label()
        Me.lblCurrentUPC = New System.Windows.Forms.Label()
        Me.lstTags = New System.Windows.Forms.ListBox()
        Me.btnRecodeScanTagRecodeItem = New System.Windows.Forms.Button()
        Me.btnRecodeScanTagDoorCorrect = New System.Windows.Forms.Button()
        Me.tabRecodeEnterNew = New System.Windows.Forms.TabPage()
        Me.txtRecodeNewManufacturingNumber = New System.Windows.Forms.TextBox()
        Me.lblRecodeNewItemNumDescription = New System.Windows.Forms.Label()
        Me.lblRecodeEPC = New System.Windows.Forms.Label()
        Me.lblRecodeUPC = New System.Windows.Forms.Label()
        Me.txtRecodeUPC = New System.Windows.Forms.TextBox()
        Me.cmbUserID = New System.Windows.Forms.ComboBox()
        Me.cmbTankId = New System.Windows.Forms.ComboBox()
        Me.btnRecodeWrite = New System.Windows.Forms.Button()
        Me.btnRecodeCancel = New System.Windows.Forms.Button()
        Me.lsvRecodeRecords = New System.Windows.Forms.ListView()
        Me.colRecodeTagId = New System.Windows.Forms.ColumnHeader()
        Me.colRecodeRecodedTagId = New System.Windows.Forms.ColumnHeader()
        Me.colRecodeStatus = New System.Windows.Forms.ColumnHeader()
        Me.tbpKillTags = New System.Windows.Forms.TabPage()
        Me.lblKillEPC = New System.Windows.Forms.Label()
        Me.lblKillUPC = New System.Windows.Forms.Label()
        Me.tbpTagInitializing = New System.Windows.Forms.TabPage()
        Me.lblLastTagIdValue = New System.Windows.Forms.Label()
        Me.lblMessageValue = New System.Windows.Forms.Label()
        Me.lblCountStatus = New System.Windows.Forms.Label()
        Me.UltraLabel54 = New System.Windows.Forms.Label()
        Me.btnWriteTag = New System.Windows.Forms.Button()
        Me.btnInitTag = New System.Windows.Forms.Button()
        Me.btnRevertTag = New System.Windows.Forms.Button()
        Me.optConnection_DIRECT = New System.Windows.Forms.RadioButton()
        Me.optConnection_INDIRECT = New System.Windows.Forms.RadioButton()
        Me.tbpReadTags = New System.Windows.Forms.TabPage()
        Me.lvwInventory = New System.Windows.Forms.ListView()
        Me.colTagId = New System.Windows.Forms.ColumnHeader()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colCount = New System.Windows.Forms.ColumnHeader()
        Me.lblReadTagCount = New System.Windows.Forms.Label()
        Me.lblTagsRead = New System.Windows.Forms.Label()
        Me.lblTagsSent = New System.Windows.Forms.Label()
        Me.btnClearInventory = New System.Windows.Forms.Button()
        Me.tbpRewrite = New System.Windows.Forms.TabPage()
        Me.StatusStrip.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.cmsMenu.SuspendLayout()
        Me.tbcModes.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslVersion, Me.tsslCurrentShift, Me.tsslRG900Status, Me.tsslCoreStatus})
        Me.StatusStrip.Name = "StatusStrip"
        Me.tsslVersion.Name = "tsslVersion"
        Me.tsslCurrentShift.Name = "tsslCurrentShift"
        Me.tsslRG900Status.Name = "tsslRG900Status"
        Me.tsslCoreStatus.Name = "tsslCoreStatus"
        '
        'tmrInventoryColorUpdate
        '
        Me.tmrInventoryColorUpdate.Enabled = True
        Me.tmrInventoryColorUpdate.Interval = 1000
        '
        'tmrPoll
        '
        Me.tmrPoll.Enabled = True
        Me.tmrPoll.Interval = 500
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.Controls.Add(Me.btnMenuRecodeTag, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMenuKillTag, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMenuInitTag, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMenuReadTag, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMenuRewrite, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnMenu, 5, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(784, 50)
        Me.btnMenuRecodeTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMenuRecodeTag.Name = "btnMenuRecodeTag"
        Me.btnMenuRecodeTag.Tag = "Action1"
        Me.btnMenuRecodeTag.Text = "Recode"
        Me.btnMenuKillTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMenuKillTag.Name = "btnMenuKillTag"
        Me.btnMenuKillTag.Tag = "Action2"
        Me.btnMenuKillTag.Text = "Kill"
        Me.btnMenuInitTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMenuInitTag.Name = "btnMenuInitTag"
        Me.btnMenuInitTag.Tag = "Action3"
        Me.btnMenuInitTag.Text = "Tag init"
        Me.btnMenuReadTag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMenuReadTag.Name = "btnMenuReadTag"
        Me.btnMenuReadTag.Tag = "Action4"
        Me.btnMenuReadTag.Text = "Read tags"
        Me.btnMenuRewrite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMenuRewrite.Name = "btnMenuRewrite"
        Me.btnMenuRewrite.Tag = "Action5"
        Me.btnMenuRewrite.Text = "Rewrite"
        Me.btnMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnMenu.Name = "btnMenu"
        Me.btnMenu.Text = "Menu"
        '
        'cmsMenu
        '
        Me.cmsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions, Me.mnuSep2, Me.mnuExit})
        Me.cmsMenu.Name = "cmsMenu"
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Text = "Options"
        Me.mnuSep2.Name = "mnuSep2"
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Text = "Exit"
        '
        'lblStationConfig
        '
        Me.lblStationConfig.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStationConfig.Name = "lblStationConfig"
        Me.lblStationConfig.Size = New System.Drawing.Size(784, 20)
        '
        'tbcModes: the mode buttons choose the page, so the tabs themselves are hidden
        '
        Me.tbcModes.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tbcModes.Controls.Add(Me.tbpRecodeTags)
        Me.tbcModes.Controls.Add(Me.tbpKillTags)
        Me.tbcModes.Controls.Add(Me.tbpTagInitializing)
        Me.tbcModes.Controls.Add(Me.tbpReadTags)
        Me.tbcModes.Controls.Add(Me.tbpRewrite)
        Me.tbcModes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcModes.ItemSize = New System.Drawing.Size(0, 1)
        Me.tbcModes.Name = "tbcModes"
        Me.tbcModes.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'tbpRecodeTags
        '
        Me.tbpRecodeTags.Controls.Add(Me.lsvRecodeRecords)
        Me.tbpRecodeTags.Controls.Add(Me.tbcRecodeSteps)
        Me.tbpRecodeTags.Name = "tbpRecodeTags"
        Me.tbpRecodeTags.Text = "Recode"
        Me.tbcRecodeSteps.Controls.Add(Me.tabRecodeScanTag)
        Me.tbcRecodeSteps.Controls.Add(Me.tabRecodeEnterNew)
        Me.tbcRecodeSteps.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbcRecodeSteps.Name = "tbcRecodeSteps"
        Me.tbcRecodeSteps.Size = New System.Drawing.Size(776, 230)
        '
        'tabRecodeScanTag
        '
        Me.tabRecodeScanTag.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRecodeScanTagTagID, Me.lblRecodeScanTagDescription, Me.lblStatus, Me.lblMessage, Me.lblCurrentEPC, Me.lblCurrentUPC, Me.lstTags, Me.btnRecodeScanTagRecodeItem, Me.btnRecodeScanTagDoorCorrect})
        Me.tabRecodeScanTag.Name = "tabRecodeScanTag"
        Me.tabRecodeScanTag.Text = "Scan tag"
        Me.lblRecodeScanTagTagID.Location = New System.Drawing.Point(10, 10)
        Me.lblRecodeScanTagTagID.Name = "lblRecodeScanTagTagID"
        Me.lblRecodeScanTagTagID.Size = New System.Drawing.Size(500, 20)
        Me.lblRecodeScanTagDescription.Location = New System.Drawing.Point(10, 35)
        Me.lblRecodeScanTagDescription.Name = "lblRecodeScanTagDescription"
        Me.lblRecodeScanTagDescription.Size = New System.Drawing.Size(500, 20)
        Me.lblStatus.Location = New System.Drawing.Point(10, 60)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(500, 20)
        Me.lblMessage.Location = New System.Drawing.Point(10, 85)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(500, 20)
        Me.lblCurrentEPC.Location = New System.Drawing.Point(10, 110)
        Me.lblCurrentEPC.Name = "lblCurrentEPC"
        Me.lblCurrentEPC.Size = New System.Drawing.Size(245, 20)
        Me.lblCurrentUPC.Location = New System.Drawing.Point(265, 110)
        Me.lblCurrentUPC.Name = "lblCurrentUPC"
        Me.lblCurrentUPC.Size = New System.Drawing.Size(245, 20)
        Me.lstTags.Location = New System.Drawing.Point(530, 10)
        Me.lstTags.Name = "lstTags"
        Me.lstTags.Size = New System.Drawing.Size(230, 120)
        Me.btnRecodeScanTagRecodeItem.Location = New System.Drawing.Point(10, 145)
        Me.btnRecodeScanTagRecodeItem.Name = "btnRecodeScanTagRecodeItem"
        Me.btnRecodeScanTagRecodeItem.Size = New System.Drawing.Size(150, 40)
        Me.btnRecodeScanTagRecodeItem.Text = "Recode item"
        Me.btnRecodeScanTagDoorCorrect.Location = New System.Drawing.Point(170, 145)
        Me.btnRecodeScanTagDoorCorrect.Name = "btnRecodeScanTagDoorCorrect"
        Me.btnRecodeScanTagDoorCorrect.Size = New System.Drawing.Size(150, 40)
        Me.btnRecodeScanTagDoorCorrect.Text = "Door correct"
        '
        'tabRecodeEnterNew
        '
        Me.tabRecodeEnterNew.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtRecodeNewManufacturingNumber, Me.lblRecodeNewItemNumDescription, Me.lblRecodeEPC, Me.lblRecodeUPC, Me.txtRecodeUPC, Me.cmbUserID, Me.cmbTankId, Me.btnRecodeWrite, Me.btnRecodeCancel})
        Me.tabRecodeEnterNew.Name = "tabRecodeEnterNew"
        Me.tabRecodeEnterNew.Text = "New item number"
        Me.txtRecodeNewManufacturingNumber.Location = New System.Drawing.Point(10, 10)
        Me.txtRecodeNewManufacturingNumber.Name = "txtRecodeNewManufacturingNumber"
        Me.txtRecodeNewManufacturingNumber.Size = New System.Drawing.Size(200, 20)
        Me.lblRecodeNewItemNumDescription.Location = New System.Drawing.Point(220, 10)
        Me.lblRecodeNewItemNumDescription.Name = "lblRecodeNewItemNumDescription"
        Me.lblRecodeNewItemNumDescription.Size = New System.Drawing.Size(540, 20)
        Me.lblRecodeEPC.Location = New System.Drawing.Point(10, 40)
        Me.lblRecodeEPC.Name = "lblRecodeEPC"
        Me.lblRecodeEPC.Size = New System.Drawing.Size(245, 20)
        Me.lblRecodeUPC.Location = New System.Drawing.Point(265, 40)
        Me.lblRecodeUPC.Name = "lblRecodeUPC"
        Me.lblRecodeUPC.Size = New System.Drawing.Size(245, 20)
        Me.txtRecodeUPC.Location = New System.Drawing.Point(10, 70)
        Me.txtRecodeUPC.Name = "txtRecodeUPC"
        Me.txtRecodeUPC.Size = New System.Drawing.Size(200, 20)
        Me.cmbUserID.Location = New System.Drawing.Point(220, 70)
        Me.cmbUserID.Name = "cmbUserID"
        Me.cmbUserID.Size = New System.Drawing.Size(150, 20)
        Me.cmbTankId.Location = New System.Drawing.Point(380, 70)
        Me.cmbTankId.Name = "cmbTankId"
        Me.cmbTankId.Size = New System.Drawing.Size(150, 20)
        Me.btnRecodeWrite.Enabled = False
        Me.btnRecodeWrite.Location = New System.Drawing.Point(10, 145)
        Me.btnRecodeWrite.Name = "btnRecodeWrite"
        Me.btnRecodeWrite.Size = New System.Drawing.Size(150, 40)
        Me.btnRecodeWrite.Text = "Write tag"
        Me.btnRecodeCancel.Location = New System.Drawing.Point(170, 145)
        Me.btnRecodeCancel.Name = "btnRecodeCancel"
        Me.btnRecodeCancel.Size = New System.Drawing.Size(150, 40)
        Me.btnRecodeCancel.Text = "Cancel"
        '
        'lsvRecodeRecords
        '
        Me.lsvRecodeRecords.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colRecodeTagId, Me.colRecodeRecodedTagId, Me.colRecodeStatus})
        Me.lsvRecodeRecords.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvRecodeRecords.FullRowSelect = True
        Me.lsvRecodeRecords.Name = "lsvRecodeRecords"
        Me.lsvRecodeRecords.View = System.Windows.Forms.View.Details
        Me.colRecodeTagId.Text = "Tag"
        Me.colRecodeTagId.Width = 300
        Me.colRecodeRecodedTagId.Text = "Recoded tag"
        Me.colRecodeRecodedTagId.Width = 200
        Me.colRecodeStatus.Text = "Status"
        Me.colRecodeStatus.Width = 250
        '
        'tbpKillTags
        '
        Me.tbpKillTags.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblKillEPC, Me.lblKillUPC})
        Me.tbpKillTags.Name = "tbpKillTags"
        Me.tbpKillTags.Text = "Kill"
        Me.lblKillEPC.Location = New System.Drawing.Point(10, 10)
        Me.lblKillEPC.Name = "lblKillEPC"
        Me.lblKillEPC.Size = New System.Drawing.Size(500, 20)
        Me.lblKillUPC.Location = New System.Drawing.Point(10, 35)
        Me.lblKillUPC.Name = "lblKillUPC"
        Me.lblKillUPC.Size = New System.Drawing.Size(500, 20)
        '
        'tbpTagInitializing
        '
        Me.tbpTagInitializing.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblLastTagIdValue, Me.lblMessageValue, Me.lblCountStatus, Me.UltraLabel54, Me.btnWriteTag, Me.btnInitTag, Me.btnRevertTag, Me.optConnection_DIRECT, Me.optConnection_INDIRECT})
        Me.tbpTagInitializing.Name = "tbpTagInitializing"
        Me.tbpTagInitializing.Text = "Tag init"
        Me.lblLastTagIdValue.Location = New System.Drawing.Point(10, 10)
        Me.lblLastTagIdValue.Name = "lblLastTagIdValue"
        Me.lblLastTagIdValue.Size = New System.Drawing.Size(500, 20)
        Me.lblMessageValue.Location = New System.Drawing.Point(10, 35)
        Me.lblMessageValue.Name = "lblMessageValue"
        Me.lblMessageValue.Size = New System.Drawing.Size(500, 20)
        Me.lblCountStatus.Location = New System.Drawing.Point(10, 60)
        Me.lblCountStatus.Name = "lblCountStatus"
        Me.lblCountStatus.Size = New System.Drawing.Size(500, 20)
        Me.UltraLabel54.Location = New System.Drawing.Point(10, 85)
        Me.UltraLabel54.Name = "UltraLabel54"
        Me.UltraLabel54.Size = New System.Drawing.Size(500, 20)
        Me.optConnection_DIRECT.Location = New System.Drawing.Point(10, 110)
        Me.optConnection_DIRECT.Name = "optConnection_DIRECT"
        Me.optConnection_DIRECT.Size = New System.Drawing.Size(120, 20)
        Me.optConnection_DIRECT.Text = "Direct"
        Me.optConnection_INDIRECT.Location = New System.Drawing.Point(140, 110)
        Me.optConnection_INDIRECT.Name = "optConnection_INDIRECT"
        Me.optConnection_INDIRECT.Size = New System.Drawing.Size(120, 20)
        Me.optConnection_INDIRECT.Text = "Indirect"
        Me.btnInitTag.Location = New System.Drawing.Point(10, 145)
        Me.btnInitTag.Name = "btnInitTag"
        Me.btnInitTag.Size = New System.Drawing.Size(150, 40)
        Me.btnInitTag.Text = "Init"
        Me.btnRevertTag.Enabled = False
        Me.btnRevertTag.Location = New System.Drawing.Point(170, 145)
        Me.btnRevertTag.Name = "btnRevertTag"
        Me.btnRevertTag.Size = New System.Drawing.Size(150, 40)
        Me.btnRevertTag.Text = "Revert"
        Me.btnWriteTag.Location = New System.Drawing.Point(330, 145)
        Me.btnWriteTag.Name = "btnWriteTag"
        Me.btnWriteTag.Size = New System.Drawing.Size(150, 40)
        Me.btnWriteTag.Text = "Write tag"
        '
        'tbpReadTags
        '
        Me.tbpReadTags.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwInventory, Me.lblReadTagCount, Me.lblTagsRead, Me.lblTagsSent, Me.btnClearInventory})
        Me.tbpReadTags.Name = "tbpReadTags"
        Me.tbpReadTags.Text = "Read tags"
        Me.lvwInventory.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTagId, Me.colDescription, Me.colCount})
        Me.lvwInventory.FullRowSelect = True
        Me.lvwInventory.Location = New System.Drawing.Point(10, 10)
        Me.lvwInventory.Name = "lvwInventory"
        Me.lvwInventory.Size = New System.Drawing.Size(750, 330)
        Me.lvwInventory.View = System.Windows.Forms.View.Details
        Me.colTagId.Text = "Tag"
        Me.colTagId.Width = 300
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 350
        Me.colCount.Text = "Count"
        Me.colCount.Width = 80
        Me.lblReadTagCount.Location = New System.Drawing.Point(10, 350)
        Me.lblReadTagCount.Name = "lblReadTagCount"
        Me.lblReadTagCount.Size = New System.Drawing.Size(100, 20)
        Me.lblReadTagCount.Text = "0"
        Me.lblTagsRead.Location = New System.Drawing.Point(120, 350)
        Me.lblTagsRead.Name = "lblTagsRead"
        Me.lblTagsRead.Size = New System.Drawing.Size(150, 20)
        Me.lblTagsSent.Location = New System.Drawing.Point(280, 350)
        Me.lblTagsSent.Name = "lblTagsSent"
        Me.lblTagsSent.Size = New System.Drawing.Size(150, 20)
        Me.btnClearInventory.Location = New System.Drawing.Point(610, 345)
        Me.btnClearInventory.Name = "btnClearInventory"
        Me.btnClearInventory.Size = New System.Drawing.Size(150, 30)
        Me.btnClearInventory.Text = "Clear"
        '
        'tbpRewrite
        '
        Me.tbpRewrite.Name = "tbpRewrite"
        Me.tbpRewrite.Text = "Rewrite"
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.tbcModes)
        Me.Controls.Add(Me.lblStationConfig)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip)
        Me.Name = "frmMain"
        Me.Text = "Recode Station"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.cmsMenu.ResumeLayout(False)
        Me.tbcModes.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

        AddHandler Me.Activated, AddressOf Me.OnFormActivated
        AddHandler Me.Shown, AddressOf Me.OnFormShown
        AddHandler Me.tbcModes.Selected, AddressOf Me.OnTabSelected
        AddHandler Me.btnMenuRecodeTag.Click, AddressOf Me.OnButtonClick
        AddHandler Me.btnMenuKillTag.Click, AddressOf Me.OnButtonClick
        AddHandler Me.btnMenuInitTag.Click, AddressOf Me.OnButtonClick
        AddHandler Me.btnMenuReadTag.Click, AddressOf Me.OnButtonClick
        AddHandler Me.btnMenuRewrite.Click, AddressOf Me.OnButtonClick
        AddHandler Me.btnMenu.Click, AddressOf Me.OnMenuButtonClick
        AddHandler Me.mnuOptions.Click, AddressOf Me.OnSettingsClick
        AddHandler Me.mnuExit.Click, AddressOf Me.OnExitClick
        AddHandler Me.btnRecodeScanTagRecodeItem.Click, AddressOf Me.OnAddRecordClicked
        AddHandler Me.btnRecodeScanTagDoorCorrect.Click, AddressOf Me.OnSaveRecordClicked
        AddHandler Me.btnRecodeCancel.Click, AddressOf Me.OnCancelClicked
        AddHandler Me.btnRecodeWrite.Click, AddressOf Me.OnWriteTagClicked
        AddHandler Me.btnClearInventory.Click, AddressOf Me.OnResetCountClick
        AddHandler Me.tmrInventoryColorUpdate.Tick, AddressOf Me.OnColorUpdateTick
        AddHandler Me.tmrPoll.Tick, AddressOf Me.OnPollTick
    End Sub
End Class
