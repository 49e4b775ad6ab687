''' <summary>
''' Records a keyboard shortcut for the settings row selected in the owning SettingsForm, which must
''' be set as Owner before the form loads. Each key press in the text box is turned into text by the
''' owner's DialogHelper and stored directly in HookWindow.ShortCutKey, and the text box mirrors
''' that value. On OK the stored shortcut must contain a modifier key and must not clash within the
''' selected group before the dialog closes with OK; the None and Cancel buttons close with No and
''' Cancel.
''' </summary>
Public Class ShortcutKeyForm
    Friend ShortCutKey As String = ""
    Private ownerForm As SettingsForm
    ''' <summary>
    ''' Extended window style that gives the dialog a tool-window frame, which keeps it off the
    ''' taskbar.
    ''' </summary>
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Sub Setting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Owner is cast to SettingsForm here, and every handler below uses ownerForm, so the
        ' dialog must be shown with a SettingsForm owner.
        ownerForm = Me.Owner
        TextBoxShortCutKey.Text = ownerForm.HookWindow.ShortCutKey
        With ToolTipHelp
            .UseFading = True
            .UseAnimation = True
            .ToolTipTitle = Application.ProductName
            .InitialDelay = 1200 'ツール・チップが表示されるまでの時間。
            .ReshowDelay = 700 'ツール・チップが再表示されるまでの時間。
            .AutoPopDelay = 12000 '始めの数秒間は表示だが、その後消えるとき。フォームが消えると見えない。
        End With
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim createparam As CreateParams = MyBase.CreateParams
            createparam.ExStyle = createparam.ExStyle Or WS_EX_TOOLWINDOW
            Return createparam
        End Get
    End Property

    Private Sub Setting_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Focus the box on show so key presses reach the capture handler immediately.
        If Not TextBoxShortCutKey.Focused Then
            TextBoxShortCutKey.Focus()
        End If
    End Sub

    Private Sub ButtonNone_Click(sender As Object, e As EventArgs) Handles ButtonNone.Click
        ownerForm.HookWindow.ShortCutKey = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.No
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Try
            Dim groupIndex As Integer = ownerForm.GetSelectedGroupIndex(ownerForm.EditedSettings)
            If TextBoxShortCutKey.Text = "なし" Or String.IsNullOrEmpty(TextBoxShortCutKey.Text) Then
                ownerForm.HookWindow.ShortCutKey = ""
            Else
                ' Text containing none of the [Alt], [Ctrl] or [Shift] tags is rejected with
                ' message 202.
                If ownerForm.HookWindow.ShortCutKey.IndexOf("[Alt]") = -1 AndAlso
                    ownerForm.HookWindow.ShortCutKey.IndexOf("[Ctrl]") = -1 AndAlso
                    ownerForm.HookWindow.ShortCutKey.IndexOf("[Shift]") = -1 Then
                    ownerForm.DialogHelper.ShowMessage(ownerForm.Config.GetMessage(202), MessageBoxIcon.Error)
                    ' Setting None keeps the dialog open so the user can record another key.
                    Me.DialogResult = DialogResult.None
                    TextBoxShortCutKey.Focus()
                    Exit Sub
                End If
                For l As Integer = 0 To ownerForm.EditedSettings.Groups(groupIndex).ShortCutKeys.Length - 1
                    ' The current grid row's own entry is skipped, so saving its unchanged
                    ' shortcut again is not reported as a duplicate (message 205).
                    If ownerForm.EditedSettings.Groups(groupIndex).ShortCutKeys(l) = ownerForm.HookWindow.ShortCutKey And Not l = ownerForm.DataGridViewSettingArea.CurrentRow.Index Then
                        ownerForm.DialogHelper.ShowMessage(ownerForm.Config.GetMessage(205), MessageBoxIcon.Error)
                        Me.DialogResult = DialogResult.None
                        TextBoxShortCutKey.Focus()
                        Exit Sub
                    End If
                Next
                ' The text box always equals HookWindow.ShortCutKey because of the TextChanged
                ' handler, so the value checked above is the value stored.
                ownerForm.HookWindow.ShortCutKey = TextBoxShortCutKey.Text
            End If
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub TextBoxShortCutKey_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBoxShortCutKey.KeyDown
        ' Every key pressed, modifiers included, replaces the shortcut with the text for the
        ' current combination.
        ownerForm.HookWindow.ShortCutKey = ownerForm.DialogHelper.GetKeyText(e)
        TextBoxShortCutKey.Text = ownerForm.HookWindow.ShortCutKey
    End Sub

    Private Sub TextBoxShortCutKey_TextChanged(sender As Object, e As EventArgs) Handles TextBoxShortCutKey.TextChanged
        ' Any text change that does not come from a captured key is undone by restoring the stored
        ' shortcut.
        TextBoxShortCutKey.Text = ownerForm.HookWindow.ShortCutKey
    End Sub
End Class
