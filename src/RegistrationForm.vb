Public Class RegistrationForm
    Private _dpiScale As Single = 1.0F

    ''' <summary>
    ''' Set before each ShowDialog: the minimum size follows the scale as the shortcut dialog's
    ''' does, so at 1.5 the form is at least 570 by 345.
    ''' </summary>
    Friend Property DpiScale As Single
        Get
            Return _dpiScale
        End Get
        Set(value As Single)
            _dpiScale = value
            Me.MinimumSize = New Size(CInt(380.0F * value), CInt(230.0F * value))
        End Set
    End Property

    ''' <summary>
    ''' The settings form ends this dialog by hiding it. Under Mono a modal form hidden that way
    ''' cannot be shown modally again, so hiding it while modal closes it by DialogResult instead.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(value As Boolean)
        If Not value AndAlso Me.Modal AndAlso Me.DialogResult = DialogResult.None Then
            Me.DialogResult = DialogResult.Cancel
        Else
            MyBase.SetVisibleCore(value)
        End If
    End Sub

    Private Sub Registration_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TextBoxSerial.Focus()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
