' Collects one line of text in a dialog and closes with OK only once the text passes validation.
' The caller sets ScreenMode, ExistingTexts and pForm before showing it. Load sets up the label
' and tooltip, and the OK handler checks the trailing-trimmed input. After DialogResult.OK the
' caller reads InputText. Enter and Escape in the text box run the same OK and Cancel handlers.
Imports System.IO

Public Class TextEntryForm

    Protected Friend Enum ScreenKind As Integer
        [Default] = 0
    End Enum
    Protected Friend Property ScreenMode As Integer
    Protected Friend Property ExistingTexts As String()
    ''' <summary>
    ''' In the default mode, both Load and the OK check read pForm.Config, so pForm must be set
    ''' before the form loads.
    ''' </summary>
    Protected Friend Property pForm As SettingsForm

    Public ReadOnly Property InputText As String
        Get
            Return TextBoxInputText.Text
        End Get
    End Property

    Private Sub ClickOK(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click
        Dim result As Boolean = False
        Dim strInput As String = ""
        Dim strSpecialChar As String = ""
        Try
            ' RTrim means input made only of trailing spaces counts as empty below.
            strInput = RTrim(TextBoxInputText.Text)
            ' If ScreenMode is anything other than Default, no case matches, so result stays False
            ' and OK never closes the form.
            Select Case ScreenMode
                Case ScreenKind.Default
                    'check empty
                    If String.IsNullOrEmpty(strInput) Then
                        MessageBox.Show("入力がありません", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Dim invalid As Char() = System.IO.Path.GetInvalidFileNameChars()
                    'check special char
                    For Each c As Char In invalid
                        If strInput.Contains(c) Then
                            strSpecialChar += c.ToString()
                        End If
                    Next
                    If strSpecialChar.Length > 0 Then
                        MessageBox.Show(pForm.Config.GetMessage(210) & Space(1) & strSpecialChar)
                        Exit Sub
                    End If
                    'check duplicate text
                    If ExistingTexts IsNot Nothing AndAlso ExistingTexts.Contains(strInput, StringComparer.OrdinalIgnoreCase) Then
                        MessageBox.Show("同じ名前が既に存在します", "重複エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        result = False
                    Else
                        ' Writing the trimmed value back makes InputText return it without
                        ' trailing spaces.
                        TextBoxInputText.Text = strInput
                        result = True
                    End If
            End Select
            If result Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClickCancel(sender As System.Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Me_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Select Case ScreenMode
            Case ScreenKind.Default
                Me.LabelTextEntry.Text = "設定グループ名"
                Me.ToolTipHelp.ToolTipTitle = Application.ProductName
                Me.ToolTipHelp.UseFading = True
                Me.ToolTipHelp.UseAnimation = True
                Me.ToolTipHelp.InitialDelay = 1200
                Me.ToolTipHelp.ReshowDelay = 700
                Me.ToolTipHelp.AutoPopDelay = 12000
                Me.ToolTipHelp.SetToolTip(Me.TextBoxInputText, pForm.Config.GetMessage(118))
            Case Else
                Me.LabelTextEntry.Text = "テキストを入力してください"
        End Select
    End Sub

    Private Sub SetCaret(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Me.TextBoxInputText.Focus()
        ' Putting the caret at position 0 keeps any preset text visible from its start.
        Me.TextBoxInputText.SelectionStart = 0
    End Sub

    Private Sub KeyDown_TextBox(sender As Object, e As KeyEventArgs) Handles TextBoxInputText.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The handlers ignore their arguments, so passing Nothing is enough to reuse them.
            ClickOK(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            ClickCancel(Nothing, Nothing)
        End If
    End Sub

End Class
