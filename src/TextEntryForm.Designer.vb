<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextEntryForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TextEntryForm))
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.TextBoxInputText = New System.Windows.Forms.TextBox()
        Me.LabelTextEntry = New System.Windows.Forms.Label()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleDescription = "Change is canceled."
        Me.ButtonCancel.AccessibleName = "Button_Cancel"
        Me.ButtonCancel.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonCancel.Location = New System.Drawing.Point(314, 75)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleDescription = "Change is saved."
        Me.ButtonOK.AccessibleName = "Button_OK"
        Me.ButtonOK.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonOK.Location = New System.Drawing.Point(219, 75)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 33)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "決定"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'TextBoxInputText
        '
        Me.TextBoxInputText.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TextBoxInputText.Location = New System.Drawing.Point(12, 40)
        Me.TextBoxInputText.MaxLength = 227
        Me.TextBoxInputText.Name = "TextBoxInputText"
        Me.TextBoxInputText.Size = New System.Drawing.Size(388, 23)
        Me.TextBoxInputText.TabIndex = 1
        '
        'LabelTextEntry
        '
        Me.LabelTextEntry.AutoSize = True
        Me.LabelTextEntry.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelTextEntry.Location = New System.Drawing.Point(13, 13)
        Me.LabelTextEntry.Name = "LabelTextEntry"
        Me.LabelTextEntry.Size = New System.Drawing.Size(119, 16)
        Me.LabelTextEntry.TabIndex = 0
        Me.LabelTextEntry.Text = "設定グループ名"
        '
        'FrmTextEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelTextEntry)
        Me.Controls.Add(Me.TextBoxInputText)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(430, 162)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(430, 162)
        Me.Name = "FrmTextEntry"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MagPosition of window"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxInputText As System.Windows.Forms.TextBox
    Friend WithEvents LabelTextEntry As System.Windows.Forms.Label
    Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
End Class
