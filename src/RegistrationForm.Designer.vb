<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RegistrationForm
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LabelSetting = New System.Windows.Forms.Label()
        Me.LabelHelp = New System.Windows.Forms.Label()
        Me.TextBoxSerial = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LinkLabelRegistURL = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'LabelSetting
        '
        Me.LabelSetting.AutoSize = True
        Me.LabelSetting.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSetting.Location = New System.Drawing.Point(18, 17)
        Me.LabelSetting.Name = "LabelSetting"
        Me.LabelSetting.TabIndex = 10
        Me.LabelSetting.Text = "製品登録"
        '
        'LabelHelp
        '
        Me.LabelHelp.AutoSize = True
        Me.LabelHelp.Location = New System.Drawing.Point(32, 49)
        Me.LabelHelp.Name = "LabelHelp"
        Me.LabelHelp.TabIndex = 11
        Me.LabelHelp.Text = "シリアルコードを入力してください。"
        '
        'TextBoxSerial
        '
        Me.TextBoxSerial.AccessibleName = "TextBox_Serial"
        Me.TextBoxSerial.Location = New System.Drawing.Point(35, 78)
        Me.TextBoxSerial.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxSerial.Name = "TextBoxSerial"
        Me.TextBoxSerial.Size = New System.Drawing.Size(300, 23)
        Me.TextBoxSerial.TabIndex = 1
        Me.TextBoxSerial.WordWrap = False
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleDescription = "The serial is registered."
        Me.ButtonOK.AccessibleName = "Button_OK"
        Me.ButtonOK.Location = New System.Drawing.Point(154, 120)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 33)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "決定"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleDescription = "Registration is canceled."
        Me.ButtonCancel.AccessibleName = "Button_Cancel"
        Me.ButtonCancel.Location = New System.Drawing.Point(249, 120)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LinkLabelRegistURL
        '
        Me.LinkLabelRegistURL.AutoSize = True
        Me.LinkLabelRegistURL.Location = New System.Drawing.Point(32, 166)
        Me.LinkLabelRegistURL.Name = "LinkLabelRegistURL"
        Me.LinkLabelRegistURL.TabIndex = 4
        Me.LinkLabelRegistURL.TabStop = True
        Me.LinkLabelRegistURL.Text = "シリアルコードの購入はこちら"
        '
        'FrmRegistration
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(364, 200)
        Me.ControlBox = False
        Me.Controls.Add(Me.LinkLabelRegistURL)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.TextBoxSerial)
        Me.Controls.Add(Me.LabelHelp)
        Me.Controls.Add(Me.LabelSetting)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(380, 230)
        Me.Name = "FrmRegistration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "製品登録"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelSetting As Label
    Friend WithEvents LabelHelp As Label
    Friend WithEvents TextBoxSerial As TextBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents LinkLabelRegistURL As LinkLabel
End Class
