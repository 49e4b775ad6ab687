Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    '''<summary>
    '''デザイナー サポートに必要なメソッドです。コード エディターで
    '''このメソッドの内容を変更しないでください。
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.ButtonRegist = New System.Windows.Forms.Button
        Me.StatusStripInfo = New System.Windows.Forms.StatusStrip
        Me.LabelSetting = New System.Windows.Forms.Label
        Me.LabelStartOption = New System.Windows.Forms.Label
        Me.CheckBoxStartup = New System.Windows.Forms.CheckBox
        Me.LabelPositionSettingList = New System.Windows.Forms.Label
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.DataGridViewSettingArea = New System.Windows.Forms.DataGridView
        Me.colKindName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLocation = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colSize = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colShortCutKey = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colProcessName = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn
        Me.ButtonNew = New System.Windows.Forms.Button
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me._components)
        Me.CheckBoxAutoWait = New System.Windows.Forms.CheckBox
        Me.PanelSerialID = New System.Windows.Forms.Panel
        Me.LabelSerialID = New System.Windows.Forms.Label
        Me.CheckBoxMultiProc = New System.Windows.Forms.CheckBox
        Me.TimerClickProcess = New System.Windows.Forms.Timer(Me._components)
        Me.CheckBoxStatusRelease = New System.Windows.Forms.CheckBox
        Me.ComboBoxSettingsGroup = New System.Windows.Forms.ComboBox
        Me.ButtonAddSettingsGroup = New System.Windows.Forms.Button
        Me.ButtonDelSettingsGroup = New System.Windows.Forms.Button
        CType(Me.DataGridViewSettingArea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSerialID.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonExit
        '
        Me.ButtonExit.AccessibleDescription = "The exit of software"
        Me.ButtonExit.AccessibleName = "Button_Exit"
        Me.ButtonExit.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ButtonExit.Location = New System.Drawing.Point(533, 17)
        Me.ButtonExit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonExit.MinimumSize = New System.Drawing.Size(70, 38)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(70, 38)
        Me.ButtonExit.TabIndex = 13
        Me.ButtonExit.Text = "終了"
        Me.ButtonExit.UseVisualStyleBackColor = False
        '
        'ButtonRegist
        '
        Me.ButtonRegist.AccessibleDescription = "Product registration."
        Me.ButtonRegist.AccessibleName = "Button_Regist"
        Me.ButtonRegist.Location = New System.Drawing.Point(452, 17)
        Me.ButtonRegist.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonRegist.MinimumSize = New System.Drawing.Size(70, 38)
        Me.ButtonRegist.Name = "ButtonRegist"
        Me.ButtonRegist.Size = New System.Drawing.Size(70, 38)
        Me.ButtonRegist.TabIndex = 12
        Me.ButtonRegist.Text = "登録"
        Me.ButtonRegist.UseVisualStyleBackColor = True
        '
        'StatusStripInfo
        '
        Me.StatusStripInfo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.StatusStripInfo.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStripInfo.Location = New System.Drawing.Point(0, 493)
        Me.StatusStripInfo.Name = "StatusStripInfo"
        Me.StatusStripInfo.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStripInfo.Size = New System.Drawing.Size(752, 22)
        Me.StatusStripInfo.TabIndex = 20
        '
        'LabelSetting
        '
        Me.LabelSetting.AccessibleName = "Setting"
        Me.LabelSetting.AutoSize = True
        Me.LabelSetting.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSetting.Location = New System.Drawing.Point(18, 17)
        Me.LabelSetting.Name = "LabelSetting"
        Me.LabelSetting.Size = New System.Drawing.Size(75, 16)
        Me.LabelSetting.TabIndex = 21
        Me.LabelSetting.Text = "設定画面"
        '
        'LabelStartOption
        '
        Me.LabelStartOption.AutoSize = True
        Me.LabelStartOption.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelStartOption.Location = New System.Drawing.Point(18, 51)
        Me.LabelStartOption.Name = "LabelStartOption"
        Me.LabelStartOption.Size = New System.Drawing.Size(151, 16)
        Me.LabelStartOption.TabIndex = 22
        Me.LabelStartOption.Text = "起動時のオプション"
        '
        'CheckBoxStartup
        '
        Me.CheckBoxStartup.AccessibleDescription = "AutoStart ( start-up)"
        Me.CheckBoxStartup.AccessibleName = "CheckBox_StartUp"
        Me.CheckBoxStartup.AutoSize = True
        Me.CheckBoxStartup.Location = New System.Drawing.Point(CheckBoxIndent, 78)
        Me.CheckBoxStartup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxStartup.Name = "CheckBoxStartup"
        Me.CheckBoxStartup.Size = New System.Drawing.Size(266, 20)
        Me.CheckBoxStartup.TabIndex = 1
        Me.CheckBoxStartup.Text = "スタートアップ登録（自動起動）"
        Me.CheckBoxStartup.UseVisualStyleBackColor = True
        '
        'LabelPositionSettingList
        '
        Me.LabelPositionSettingList.AutoSize = True
        Me.LabelPositionSettingList.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelPositionSettingList.Location = New System.Drawing.Point(18, 210)
        Me.LabelPositionSettingList.Name = "LabelPositionSettingList"
        Me.LabelPositionSettingList.Size = New System.Drawing.Size(119, 16)
        Me.LabelPositionSettingList.TabIndex = 25
        Me.LabelPositionSettingList.Text = "配置設定リスト"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleDescription = "Change is saved."
        Me.ButtonOK.AccessibleName = "Button_OK"
        Me.ButtonOK.Location = New System.Drawing.Point(420, 443)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 32)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 32)
        Me.ButtonOK.TabIndex = 10
        Me.ButtonOK.Text = "決定"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleDescription = "Change is canceled."
        Me.ButtonCancel.AccessibleName = "Button_Cancel"
        Me.ButtonCancel.Location = New System.Drawing.Point(517, 443)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 32)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 32)
        Me.ButtonCancel.TabIndex = 11
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'DataGridViewSettingArea
        '
        Me.DataGridViewSettingArea.AccessibleDescription = "A user adds a setup."
        Me.DataGridViewSettingArea.AccessibleName = "DataGrid_SettingArea"
        Me.DataGridViewSettingArea.AllowUserToAddRows = False
        Me.DataGridViewSettingArea.AllowUserToDeleteRows = False
        Me.DataGridViewSettingArea.AllowUserToResizeRows = False
        Me.DataGridViewSettingArea.ColumnHeadersHeight = 24
        Me.DataGridViewSettingArea.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridViewSettingArea.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colKindName, Me.colLocation, Me.colSize, Me.colShortCutKey, Me.colProcessName, Me.colDelete})
        Me.DataGridViewSettingArea.Location = New System.Drawing.Point(21, 268)
        Me.DataGridViewSettingArea.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DataGridViewSettingArea.MinimumSize = New System.Drawing.Size(451, 120)
        Me.DataGridViewSettingArea.MultiSelect = False
        Me.DataGridViewSettingArea.Name = "DataGridViewSettingArea"
        Me.DataGridViewSettingArea.RowHeadersVisible = False
        Me.DataGridViewSettingArea.RowTemplate.Height = 21
        Me.DataGridViewSettingArea.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridViewSettingArea.Size = New System.Drawing.Size(582, 162)
        Me.DataGridViewSettingArea.TabIndex = 8
        '
        'colKindName
        '
        Me.colKindName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colKindName.Frozen = True
        Me.colKindName.HeaderText = SettingNameHeaderText
        Me.colKindName.MaxInputLength = 64
        Me.colKindName.Name = "colKindName"
        Me.colKindName.ToolTipText = "任意の設定名称です。"
        Me.colKindName.Width = 80
        '
        'colLocation
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colLocation.DefaultCellStyle = DataGridViewCellStyle6
        Me.colLocation.Frozen = True
        Me.colLocation.HeaderText = LocationHeaderText
        Me.colLocation.Name = "colLocation"
        Me.colLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colLocation.ToolTipText = "対象のアプリの位置です。"
        Me.colLocation.Width = 112
        '
        'colSize
        '
        Me.colSize.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.colSize.DefaultCellStyle = DataGridViewCellStyle7
        Me.colSize.Frozen = True
        Me.colSize.HeaderText = SizeHeaderText
        Me.colSize.Name = "colSize"
        Me.colSize.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSize.ToolTipText = "対象のアプリのサイズです。"
        Me.colSize.Width = 110
        '
        'colShortCutKey
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.colShortCutKey.DefaultCellStyle = DataGridViewCellStyle8
        Me.colShortCutKey.HeaderText = ShortcutKeyHeaderText
        Me.colShortCutKey.Name = "colShortCutKey"
        Me.colShortCutKey.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colShortCutKey.ToolTipText = "動作を割り当てるキーです。"
        Me.colShortCutKey.Width = 96
        '
        'colProcessName
        '
        Me.colProcessName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colProcessName.HeaderText = TargetProcessHeaderText
        Me.colProcessName.Name = "colProcessName"
        Me.colProcessName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colProcessName.ToolTipText = "対象のプロセスを指定します。"
        Me.colProcessName.Width = 120
        '
        'colDelete
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.ControlDark
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colDelete.DefaultCellStyle = DataGridViewCellStyle9
        Me.colDelete.HeaderText = ""
        Me.colDelete.Name = "colDelete"
        Me.colDelete.Width = 5
        '
        'ButtonNew
        '
        Me.ButtonNew.AccessibleDescription = "New."
        Me.ButtonNew.AccessibleName = "Button_new"
        Me.ButtonNew.Location = New System.Drawing.Point(21, 443)
        Me.ButtonNew.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonNew.MinimumSize = New System.Drawing.Size(86, 32)
        Me.ButtonNew.Name = "ButtonNew"
        Me.ButtonNew.Size = New System.Drawing.Size(86, 32)
        Me.ButtonNew.TabIndex = 9
        Me.ButtonNew.Text = "追加"
        Me.ButtonNew.UseVisualStyleBackColor = True
        '
        'CheckBoxAutoWait
        '
        Me.CheckBoxAutoWait.AccessibleDescription = "starts and stands by."
        Me.CheckBoxAutoWait.AccessibleName = "CheckBox_AutoWait"
        Me.CheckBoxAutoWait.AutoSize = True
        Me.CheckBoxAutoWait.Location = New System.Drawing.Point(CheckBoxIndent, 104)
        Me.CheckBoxAutoWait.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxAutoWait.Name = "CheckBoxAutoWait"
        Me.CheckBoxAutoWait.Size = New System.Drawing.Size(154, 20)
        Me.CheckBoxAutoWait.TabIndex = 2
        Me.CheckBoxAutoWait.Text = "起動と同時に待機"
        Me.CheckBoxAutoWait.UseVisualStyleBackColor = True
        '
        'PanelSerialID
        '
        Me.PanelSerialID.AutoSize = True
        Me.PanelSerialID.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSerialID.BackgroundImage = ResourceAccessor.SerialTag
        Me.PanelSerialID.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PanelSerialID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelSerialID.Controls.Add(Me.LabelSerialID)
        Me.PanelSerialID.Location = New System.Drawing.Point(426, 74)
        Me.PanelSerialID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PanelSerialID.Name = "PanelSerialID"
        Me.PanelSerialID.Size = New System.Drawing.Size(112, 26)
        Me.PanelSerialID.TabIndex = 11
        Me.PanelSerialID.Visible = False
        '
        'LabelSerialID
        '
        Me.LabelSerialID.AutoSize = True
        Me.LabelSerialID.BackColor = System.Drawing.Color.FromArgb(CType(CType(98, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(135, Byte), Integer))
        Me.LabelSerialID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabelSerialID.ForeColor = System.Drawing.Color.Gold
        Me.LabelSerialID.Image = ResourceAccessor.SerialTag
        Me.LabelSerialID.Location = New System.Drawing.Point(1, 6)
        Me.LabelSerialID.MinimumSize = New System.Drawing.Size(104, 16)
        Me.LabelSerialID.Name = "LabelSerialID"
        Me.LabelSerialID.Size = New System.Drawing.Size(104, 16)
        Me.LabelSerialID.TabIndex = 14
        Me.LabelSerialID.Text = "シリアルID："
        Me.LabelSerialID.Visible = False
        '
        'CheckBoxMultiProc
        '
        Me.CheckBoxMultiProc.AccessibleDescription = "MultiProc(useMultiLogin)"
        Me.CheckBoxMultiProc.AccessibleName = "CheckBox_MultiProc"
        Me.CheckBoxMultiProc.AutoSize = True
        Me.CheckBoxMultiProc.Location = New System.Drawing.Point(CheckBoxIndent, 156)
        Me.CheckBoxMultiProc.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxMultiProc.Name = "CheckBoxMultiProc"
        Me.CheckBoxMultiProc.Size = New System.Drawing.Size(330, 20)
        Me.CheckBoxMultiProc.TabIndex = 4
        Me.CheckBoxMultiProc.Text = "多重起動を許可する（複数ログイン向け）"
        Me.CheckBoxMultiProc.UseVisualStyleBackColor = True
        Me.CheckBoxMultiProc.Visible = False
        '
        'CheckBoxStatusRelease
        '
        Me.CheckBoxStatusRelease.AccessibleDescription = "MultiProc(useMultiLogin)"
        Me.CheckBoxStatusRelease.AccessibleName = "CheckBox_MultiProc"
        Me.CheckBoxStatusRelease.AutoSize = True
        Me.CheckBoxStatusRelease.Location = New System.Drawing.Point(CheckBoxIndent, 130)
        Me.CheckBoxStatusRelease.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CheckBoxStatusRelease.Name = "CheckBoxStatusRelease"
        Me.CheckBoxStatusRelease.Size = New System.Drawing.Size(234, 20)
        Me.CheckBoxStatusRelease.TabIndex = 3
        Me.CheckBoxStatusRelease.Text = "対象プロセスの最小化を解除"
        Me.CheckBoxStatusRelease.UseVisualStyleBackColor = True
        Me.CheckBoxStatusRelease.Visible = False
        '
        'ComboBoxSettingsGroup
        '
        Me.ComboBoxSettingsGroup.AccessibleDescription = "設定グループの選択リスト"
        Me.ComboBoxSettingsGroup.AccessibleName = "ComboBoxSettingsGroup"
        Me.ComboBoxSettingsGroup.AccessibleRole = System.Windows.Forms.AccessibleRole.ComboBox
        Me.ComboBoxSettingsGroup.DropDownHeight = 180
        Me.ComboBoxSettingsGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSettingsGroup.DropDownWidth = 320
        Me.ComboBoxSettingsGroup.FormattingEnabled = True
        Me.ComboBoxSettingsGroup.Location = New System.Drawing.Point(21, 232)
        Me.ComboBoxSettingsGroup.MaxLength = 128
        Me.ComboBoxSettingsGroup.MinimumSize = New System.Drawing.Size(257, 0)
        Me.ComboBoxSettingsGroup.Name = "ComboBoxSettingsGroup"
        Me.ComboBoxSettingsGroup.Size = New System.Drawing.Size(388, 24)
        Me.ComboBoxSettingsGroup.TabIndex = 5
        Me.ComboBoxSettingsGroup.Visible = False
        '
        'ButtonAddSettingsGroup
        '
        Me.ButtonAddSettingsGroup.AccessibleDescription = "New a settings group."
        Me.ButtonAddSettingsGroup.AccessibleName = "Button_new"
        Me.ButtonAddSettingsGroup.Location = New System.Drawing.Point(420, 228)
        Me.ButtonAddSettingsGroup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonAddSettingsGroup.MinimumSize = New System.Drawing.Size(86, 32)
        Me.ButtonAddSettingsGroup.Name = "ButtonAddSettingsGroup"
        Me.ButtonAddSettingsGroup.Size = New System.Drawing.Size(86, 32)
        Me.ButtonAddSettingsGroup.TabIndex = 6
        Me.ButtonAddSettingsGroup.Text = "追加"
        Me.ButtonAddSettingsGroup.UseVisualStyleBackColor = True
        Me.ButtonAddSettingsGroup.Visible = False
        '
        'ButtonDelSettingsGroup
        '
        Me.ButtonDelSettingsGroup.AccessibleDescription = "Delete a settings group."
        Me.ButtonDelSettingsGroup.AccessibleName = "Button_delete"
        Me.ButtonDelSettingsGroup.Location = New System.Drawing.Point(517, 228)
        Me.ButtonDelSettingsGroup.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonDelSettingsGroup.MinimumSize = New System.Drawing.Size(86, 32)
        Me.ButtonDelSettingsGroup.Name = "ButtonDelSettingsGroup"
        Me.ButtonDelSettingsGroup.Size = New System.Drawing.Size(86, 32)
        Me.ButtonDelSettingsGroup.TabIndex = 7
        Me.ButtonDelSettingsGroup.Text = "削除"
        Me.ButtonDelSettingsGroup.UseVisualStyleBackColor = True
        Me.ButtonDelSettingsGroup.Visible = False
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(752, 515)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonDelSettingsGroup)
        Me.Controls.Add(Me.ButtonAddSettingsGroup)
        Me.Controls.Add(Me.ComboBoxSettingsGroup)
        Me.Controls.Add(Me.CheckBoxStatusRelease)
        Me.Controls.Add(Me.CheckBoxMultiProc)
        Me.Controls.Add(Me.PanelSerialID)
        Me.Controls.Add(Me.CheckBoxAutoWait)
        Me.Controls.Add(Me.ButtonNew)
        Me.Controls.Add(Me.DataGridViewSettingArea)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LabelPositionSettingList)
        Me.Controls.Add(Me.CheckBoxStartup)
        Me.Controls.Add(Me.LabelStartOption)
        Me.Controls.Add(Me.LabelSetting)
        Me.Controls.Add(Me.StatusStripInfo)
        Me.Controls.Add(Me.ButtonRegist)
        Me.Controls.Add(Me.ButtonExit)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximumSize = New System.Drawing.Size(7680, 4320)
        Me.MinimumSize = New System.Drawing.Size(768, 510)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MagPosition of window"
        CType(Me.DataGridViewSettingArea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSerialID.ResumeLayout(False)
        Me.PanelSerialID.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents ButtonRegist As System.Windows.Forms.Button
    Friend WithEvents StatusStripInfo As System.Windows.Forms.StatusStrip
    Friend WithEvents LabelSetting As System.Windows.Forms.Label
    Friend WithEvents LabelStartOption As System.Windows.Forms.Label
    Friend WithEvents CheckBoxStartup As System.Windows.Forms.CheckBox
    Friend WithEvents LabelPositionSettingList As System.Windows.Forms.Label
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents DataGridViewSettingArea As System.Windows.Forms.DataGridView

End Class
