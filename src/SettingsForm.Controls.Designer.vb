Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ButtonNew As Button
    Friend WithEvents ToolTipHelp As ToolTip
    Friend WithEvents CheckBoxAutoWait As CheckBox
    Friend WithEvents PanelSerialID As Panel
    Friend WithEvents LabelSerialID As Label
    Friend WithEvents CheckBoxMultiProc As CheckBox
    Friend WithEvents colKindName As DataGridViewTextBoxColumn
    Friend WithEvents colLocation As DataGridViewButtonColumn
    Friend WithEvents colSize As DataGridViewButtonColumn
    Friend WithEvents colShortCutKey As DataGridViewButtonColumn
    Friend WithEvents colProcessName As DataGridViewButtonColumn
    Friend WithEvents colDelete As DataGridViewButtonColumn
    Friend WithEvents TimerClickProcess As Timer
    Friend WithEvents CheckBoxStatusRelease As CheckBox
    Friend WithEvents ComboBoxSettingsGroup As ComboBox
    Friend WithEvents ButtonAddSettingsGroup As Button
    Friend WithEvents ButtonDelSettingsGroup As Button
End Class
