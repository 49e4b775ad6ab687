<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AreaSetForm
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
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonNone = New System.Windows.Forms.Button()
        Me.LabelSetting = New System.Windows.Forms.Label()
        Me.LabelDetailHelp = New System.Windows.Forms.Label()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonRndLocation = New System.Windows.Forms.Button()
        Me.ButtonRndSize = New System.Windows.Forms.Button()
        Me.TextBoxSizeWidth = New System.Windows.Forms.TextBox()
        Me.TextBoxSizeHeight = New System.Windows.Forms.TextBox()
        Me.TextBoxLocationY = New System.Windows.Forms.TextBox()
        Me.TextBoxLocationX = New System.Windows.Forms.TextBox()
        Me.PictureBoxInnerAreaSet = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBoxInnerAreaSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleDescription = "Change is canceled."
        Me.ButtonCancel.AccessibleName = "Button_Cancel"
        Me.ButtonCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonCancel.Location = New System.Drawing.Point(287, 158)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonCancel.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(86, 33)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "取消"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleDescription = "Change is saved."
        Me.ButtonOK.AccessibleName = "Button_OK"
        Me.ButtonOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonOK.Location = New System.Drawing.Point(194, 158)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonOK.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(86, 33)
        Me.ButtonOK.TabIndex = 8
        Me.ButtonOK.Text = "決定"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonNone
        '
        Me.ButtonNone.AccessibleDescription = "It's none."
        Me.ButtonNone.AccessibleName = "Button_OK"
        Me.ButtonNone.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonNone.Location = New System.Drawing.Point(99, 158)
        Me.ButtonNone.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonNone.MinimumSize = New System.Drawing.Size(86, 33)
        Me.ButtonNone.Name = "ButtonNone"
        Me.ButtonNone.Size = New System.Drawing.Size(86, 33)
        Me.ButtonNone.TabIndex = 7
        Me.ButtonNone.Text = "無効"
        Me.ButtonNone.UseVisualStyleBackColor = True
        '
        'LabelSetting
        '
        Me.LabelSetting.AccessibleName = "Setting"
        Me.LabelSetting.AutoSize = True
        Me.LabelSetting.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelSetting.Location = New System.Drawing.Point(12, 11)
        Me.LabelSetting.Name = "LabelSetting"
        Me.LabelSetting.Size = New System.Drawing.Size(93, 19)
        Me.LabelSetting.TabIndex = 0
        Me.LabelSetting.Text = "設定画面"
        '
        'LabelDetailHelp
        '
        Me.LabelDetailHelp.AutoSize = True
        Me.LabelDetailHelp.Location = New System.Drawing.Point(13, 93)
        Me.LabelDetailHelp.Name = "LabelDetailHelp"
        Me.LabelDetailHelp.Size = New System.Drawing.Size(39, 16)
        Me.LabelDetailHelp.TabIndex = 33
        Me.LabelDetailHelp.Text = "説明"
        '
        'ButtonRndLocation
        '
        Me.ButtonRndLocation.AccessibleName = "Button_RoundLocation"
        Me.ButtonRndLocation.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonRndLocation.Location = New System.Drawing.Point(153, 5)
        Me.ButtonRndLocation.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonRndLocation.MinimumSize = New System.Drawing.Size(70, 33)
        Me.ButtonRndLocation.Name = "ButtonRndLocation"
        Me.ButtonRndLocation.Size = New System.Drawing.Size(80, 33)
        Me.ButtonRndLocation.TabIndex = 1
        Me.ButtonRndLocation.Text = "位置"
        Me.ButtonRndLocation.UseVisualStyleBackColor = True
        '
        'ButtonRndSize
        '
        Me.ButtonRndSize.AccessibleName = "Button_RoundSize"
        Me.ButtonRndSize.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonRndSize.Location = New System.Drawing.Point(153, 46)
        Me.ButtonRndSize.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonRndSize.MinimumSize = New System.Drawing.Size(70, 33)
        Me.ButtonRndSize.Name = "ButtonRndSize"
        Me.ButtonRndSize.Size = New System.Drawing.Size(80, 33)
        Me.ButtonRndSize.TabIndex = 4
        Me.ButtonRndSize.Text = "サイズ"
        Me.ButtonRndSize.UseVisualStyleBackColor = True
        '
        'TextBoxSizeWidth
        '
        Me.TextBoxSizeWidth.AccessibleName = "Size width."
        Me.TextBoxSizeWidth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxSizeWidth.Location = New System.Drawing.Point(252, 51)
        Me.TextBoxSizeWidth.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxSizeWidth.MaxLength = 5
        Me.TextBoxSizeWidth.MinimumSize = New System.Drawing.Size(51, 23)
        Me.TextBoxSizeWidth.Name = "TextBoxSizeWidth"
        Me.TextBoxSizeWidth.Size = New System.Drawing.Size(51, 23)
        Me.TextBoxSizeWidth.TabIndex = 5
        Me.TextBoxSizeWidth.Text = "0"
        Me.TextBoxSizeWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxSizeWidth.WordWrap = False
        '
        'TextBoxSizeHeight
        '
        Me.TextBoxSizeHeight.AccessibleName = "Size height."
        Me.TextBoxSizeHeight.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxSizeHeight.Location = New System.Drawing.Point(321, 51)
        Me.TextBoxSizeHeight.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxSizeHeight.MaxLength = 5
        Me.TextBoxSizeHeight.MinimumSize = New System.Drawing.Size(51, 23)
        Me.TextBoxSizeHeight.Name = "TextBoxSizeHeight"
        Me.TextBoxSizeHeight.Size = New System.Drawing.Size(51, 23)
        Me.TextBoxSizeHeight.TabIndex = 6
        Me.TextBoxSizeHeight.Text = "0"
        Me.TextBoxSizeHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxSizeHeight.WordWrap = False
        '
        'TextBoxLocationY
        '
        Me.TextBoxLocationY.AccessibleName = "Location y."
        Me.TextBoxLocationY.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxLocationY.Location = New System.Drawing.Point(321, 10)
        Me.TextBoxLocationY.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxLocationY.MaxLength = 5
        Me.TextBoxLocationY.MinimumSize = New System.Drawing.Size(51, 23)
        Me.TextBoxLocationY.Name = "TextBoxLocationY"
        Me.TextBoxLocationY.Size = New System.Drawing.Size(51, 23)
        Me.TextBoxLocationY.TabIndex = 3
        Me.TextBoxLocationY.Text = "0"
        Me.TextBoxLocationY.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxLocationY.WordWrap = False
        '
        'TextBoxLocationX
        '
        Me.TextBoxLocationX.AccessibleName = "Location x."
        Me.TextBoxLocationX.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TextBoxLocationX.Location = New System.Drawing.Point(252, 10)
        Me.TextBoxLocationX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TextBoxLocationX.MaxLength = 5
        Me.TextBoxLocationX.MinimumSize = New System.Drawing.Size(51, 23)
        Me.TextBoxLocationX.Name = "TextBoxLocationX"
        Me.TextBoxLocationX.Size = New System.Drawing.Size(51, 23)
        Me.TextBoxLocationX.TabIndex = 2
        Me.TextBoxLocationX.Text = "0"
        Me.TextBoxLocationX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBoxLocationX.WordWrap = False
        '
        'PictureBoxInnerAreaSet
        '
        Me.PictureBoxInnerAreaSet.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.PictureBoxInnerAreaSet.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxInnerAreaSet.Name = "PictureBoxInnerAreaSet"
        Me.PictureBoxInnerAreaSet.Size = New System.Drawing.Size(50, 50)
        Me.PictureBoxInnerAreaSet.TabIndex = 34
        Me.PictureBoxInnerAreaSet.TabStop = False
        Me.PictureBoxInnerAreaSet.Visible = False
        '
        'AreaSetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(384, 234)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBoxLocationY)
        Me.Controls.Add(Me.TextBoxLocationX)
        Me.Controls.Add(Me.TextBoxSizeHeight)
        Me.Controls.Add(Me.TextBoxSizeWidth)
        Me.Controls.Add(Me.ButtonRndSize)
        Me.Controls.Add(Me.ButtonRndLocation)
        Me.Controls.Add(Me.LabelDetailHelp)
        Me.Controls.Add(Me.LabelSetting)
        Me.Controls.Add(Me.ButtonNone)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.PictureBoxInnerAreaSet)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(32640, 32640)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 250)
        Me.Name = "FrmAreaSet"
        Me.Opacity = 0.88R
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MagPosition of window"
        Me.TopMost = True
        CType(Me.PictureBoxInnerAreaSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonNone As Button
    Friend WithEvents LabelSetting As Label
    Friend WithEvents LabelDetailHelp As Label
    Friend WithEvents ToolTipHelp As ToolTip
    Friend WithEvents ButtonRndLocation As Button
    Friend WithEvents ButtonRndSize As Button
    Friend WithEvents TextBoxSizeWidth As TextBox
    Friend WithEvents TextBoxSizeHeight As TextBox
    Friend WithEvents TextBoxLocationY As TextBox
    Friend WithEvents TextBoxLocationX As TextBox
    Friend WithEvents PictureBoxInnerAreaSet As PictureBox
End Class
