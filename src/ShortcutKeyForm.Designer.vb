<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ShortcutKeyForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextBoxShortCutKey = New System.Windows.Forms.TextBox()
        Me.ButtonNone = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.LabelHelp = New System.Windows.Forms.Label()
        Me.LabelSetting = New System.Windows.Forms.Label()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelCaution = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextBoxShortCutKey
        '
        Me.TextBoxShortCutKey.AccessibleName = "TextBox_ShortCutKey"
        Me.TextBoxShortCutKey.Location = New System.Drawing.Point(35, 106)
        Me.TextBoxShortCutKey.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxShortCutKey.Name = "TextBoxShortCutKey"
        Me.TextBoxShortCutKey.Size = New System.Drawing.Size(220, 23)
        Me.TextBoxShortCutKey.TabIndex = 1
        Me.TextBoxShortCutKey.WordWrap = False
        '
        'ButtonNone
        '
        Me.ButtonNone.AccessibleDescription = "It's none."
        Me.ButtonNone.AccessibleName = "Button_OK"
        Me.ButtonNone.Location = New System.Drawing.Point(35, 174)
        Me.ButtonNone.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonNone.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonNone.Name = "ButtonNone"
        Me.ButtonNone.Size = New System.Drawing.Size(86, 33)
        Me.ButtonNone.TabIndex = 2
        Me.ButtonNone.Text = "無効"
        Me.ButtonNone.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleDescription = "Change is canceled."
        Me.ButtonCancel.AccessibleName = "Button_Cancel"
        Me.ButtonCancel.Location = New System.Drawing.Point(225, 174)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleDescription = "Change is saved."
        Me.ButtonOK.AccessibleName = "Button_OK"
        Me.ButtonOK.Location = New System.Drawing.Point(130, 174)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 33)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "決定"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'LabelHelp
        '
        Me.LabelHelp.AutoSize = True
        Me.LabelHelp.Location = New System.Drawing.Point(32, 49)
        Me.LabelHelp.Name = "LabelHelp"
        Me.LabelHelp.Size = New System.Drawing.Size(311, 48)
        Me.LabelHelp.TabIndex = 29
        Me.LabelHelp.Text = "割当キーを設定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "修飾キー（[Shift]など）を" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "先に押しなが" &
    "ら主キーを押してください。"
        '
        'LabelSetting
        '
        Me.LabelSetting.AccessibleName = "Setting"
        Me.LabelSetting.AutoSize = True
        Me.LabelSetting.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSetting.Location = New System.Drawing.Point(18, 17)
        Me.LabelSetting.Name = "LabelSetting"
        Me.LabelSetting.Size = New System.Drawing.Size(135, 19)
        Me.LabelSetting.TabIndex = 28
        Me.LabelSetting.Text = "割当キー設定"
        '
        'LabelCaution
        '
        Me.LabelCaution.AutoSize = True
        Me.LabelCaution.ForeColor = System.Drawing.Color.Red
        Me.LabelCaution.Location = New System.Drawing.Point(18, 144)
        Me.LabelCaution.Name = "LabelCaution"
        Me.LabelCaution.Size = New System.Drawing.Size(327, 16)
        Me.LabelCaution.TabIndex = 30
        Me.LabelCaution.Text = "※既に使われているキーは設定できません。"
        '
        'FrmShortCutKey
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(364, 231)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelCaution)
        Me.Controls.Add(Me.TextBoxShortCutKey)
        Me.Controls.Add(Me.ButtonNone)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LabelHelp)
        Me.Controls.Add(Me.LabelSetting)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(380, 270)
        Me.MinimumSize = New System.Drawing.Size(380, 270)
        Me.Name = "FrmShortCutKey"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MagPosition of window"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBoxShortCutKey As TextBox
    Friend WithEvents ButtonNone As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOK As Button
    Friend WithEvents LabelHelp As Label
    Friend WithEvents LabelSetting As Label
    Friend WithEvents ToolTipHelp As ToolTip
    Friend WithEvents LabelCaution As Label
End Class
