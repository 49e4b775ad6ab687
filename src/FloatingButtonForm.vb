''' <summary>
''' A borderless-style floating form that holds one button. On load it attaches a tooltip whose text
''' depends on the input language, and its window is created as a tool window. Each resize keeps the
''' button just inside the form, and ApplyDpiScale sizes both controls from the screen's width in
''' logical pixels.
''' </summary>
Public Class FloatingButtonForm

    ''' <summary>
    ''' Win32 extended style that keeps the window out of the taskbar and the Alt+Tab list.
    ''' </summary>
    Private Const WS_EX_TOOLWINDOW As Integer = &H80

    Private Sub FloatingButtonForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            With ToolTipBtn
                .UseFading = True
                .UseAnimation = True

                .ToolTipTitle = Application.ProductName

                .InitialDelay = 1200
                .ReshowDelay = 700

                .AutoPopDelay = 12000

                ' The text is picked once, from the input language active at load time.
                .SetToolTip(ButtonRun, GetTooltipText(100))
            End With
        Catch ex As Exception

        End Try

    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            ' OR adds the flag while keeping the base class's extended styles.
            cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW
            Return cp
        End Get
    End Property


    Private Sub FloatingButtonForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' The button stays 3 pixels smaller in each dimension, so a 34×34 form gives a 31×31
        ' button.
        ButtonRun.Size = New Size(Size.Width - 3, Size.Height - 3)

    End Sub
    Friend Function GetTooltipText(messageId As Integer) As String

        Dim text As String = ""

        Dim languageName As String = Application.CurrentInputLanguage.Culture.TwoLetterISOLanguageName

        ' Any language other than "ja" falls to English, and an unknown messageId gives an empty
        ' string.
        If languageName = "ja" Then 'Japanese

            Select Case messageId

                Case 100
                    text = "左クリック = 待機と機能停止 ／ 右クリック = 設定画面"
                Case Else

                    text = ""
            End Select

        Else 'English

            Select Case messageId

                Case 100

                    text = "Left-click = standby or a stop / Right-click = setting"


                Case Else

                    text = ""
            End Select

        End If

        Return text

    End Function

    ''' <summary>
    ''' Sizes the form and its button for the screen resolution and the given scale.
    ''' </summary>
    Friend Sub ApplyDpiScale(scale As Single)

        Try

            Dim screenSize As New Size(Screen.FromControl(Me).Bounds.Width, Screen.FromControl(Me).Bounds.Height)

            ' Physical bounds divided by scale give logical pixels, so 3840 wide at scale 2 is
            ' 1920 and takes the fixed 34 × 2 = 68 size.
            screenSize = New Size(CInt(screenSize.Width / scale), CInt(screenSize.Height / scale))

            If screenSize.Width <= 1920 Then
                Me.Width = CInt(34.0F * scale)
                Me.Height = CInt(34.0F * scale)
                ButtonRun.Width = CInt(33.0F * scale)
                ButtonRun.Height = CInt(33.0F * scale)
            ElseIf screenSize.Width > 1920 Then
                ' At a logical width of 2560 and scale 1: 2560 × 0.0172 = 44.03, so the form is 47
                ' and the button is 44.
                Me.Width = CInt((screenSize.Width * 0.0172 + 3.0) * scale)
                Me.Height = CInt((screenSize.Width * 0.0172 + 3.0) * scale)
                ButtonRun.Width = CInt((screenSize.Width * 0.0172) * scale)
                ButtonRun.Height = CInt((screenSize.Width * 0.0172) * scale)
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
