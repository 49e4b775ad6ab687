''' <summary>The serial check stays in force (only refusal is tested), and the group name dialog.</summary>
Public Class RegistrationTests

    ''' <summary>
    ''' The tests below expect this serial to be refused, both when typed into the dialog and when
    ''' read from the settings file, where it is split at its single dash.
    ''' </summary>
    Private Const MadeUpSerial As String = "USER01-0123456789ABCDEF0123456789ABCDEF"

    ''' <summary>
    ''' The four checks together are what this file takes as the unregistered state, so a change to
    ''' what registration shows or hides must be matched here.
    ''' </summary>
    Private Shared Sub AssertUnregistered(form As SettingsForm)
        Assert.NotEqual(7, form.Scale.ScratchBuffer.Length)
        Assert.False(form.PanelSerialID.Visible)
        Assert.False(form.ComboBoxSettingsGroup.Visible)
        Assert.False(form.CheckBoxMultiProc.Visible)
    End Sub

    ''' <summary>
    ''' Builds a handler for WithDialogs that casts the open dialog to RegistrationForm, fills the
    ''' serial box and presses OK, so the form's own check runs as for a typed entry.
    ''' </summary>
    Private Shared Function TypeSerial(serial As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim registration As RegistrationForm = CType(dialog, RegistrationForm)
                   registration.TextBoxSerial.Text = serial
                   registration.ButtonOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub AnEmptyOrMadeUpSerialIsRefusedWith302()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 OpenSettings(form)
                 ' Each click opens the registration dialog, and Reply() then answers the message
                 ' box that the refusal raises, so Messages gets one entry per attempt.
                 WithDialogs(Sub() form.ButtonRegist.PerformClick(), TypeSerial(""), Reply())
                 WithDialogs(Sub() form.ButtonRegist.PerformClick(), TypeSerial(MadeUpSerial), Reply())
                 ' The empty serial and the made-up one give the same message, and afterwards the
                 ' settings form is still open with no serial stored.
                 Assert.Equal({form.Config.GetMessage(302), form.Config.GetMessage(302)}, Messages)
                 Assert.True(form.Visible)
                 AssertUnregistered(form)
                 Assert.Equal("", form.EditedSettings.SerialId)
             End Sub)
    End Sub

    ''' <summary>A serial written into the settings file is checked again at start: still one row only (304).</summary>
    <Fact>
    Public Sub AMadeUpSerialInTheSettingsFileStartsUnregistered()
        OnUi(Sub()
                 ' The part before the dash goes in as SerialID and the rest as SerialPS, in the
                 ' same settings file as the two rows.
                 Dim parts As String() = MadeUpSerial.Split("-"c)
                 Dim form As SettingsForm = StartWithSettings({"ST,SerialID=" & parts(0), "ST,SerialPS=" & parts(1)},
                                                              Row(0, "one", "", 0, 0, 99999, 99999, ""), Row(1, "two", "", 0, 0, 99999, 99999, ""))
                 AssertUnregistered(form)
                 OpenSettings(form)
                 ' With the serial refused at start, OK on a two-row list raises 304 and the form
                 ' stays open.
                 WithDialogs(Sub() form.ButtonOK.PerformClick(), Reply())
                 Assert.Equal({form.Config.GetMessage(304)}, Messages)
                 Assert.True(form.Visible)
             End Sub)
    End Sub

    ''' <summary>The group name dialog refuses an empty name, invalid file-name characters and a duplicate.</summary>
    <Fact>
    Public Sub TheGroupNameDialogAcceptsOnlyANewValidName()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 ' ExistingTexts is the list a new name is compared with; pForm is set to the
                 ' running settings form.
                 Using entry As New TextEntryForm With {.ExistingTexts = {"デフォルト", "Work"}, .pForm = form}
                     Dim typeName As Func(Of String, Action(Of Form)) = Function(name) Sub(dialog)
                                                                                          entry.TextBoxInputText.Text = name
                                                                                          entry.ButtonOK.PerformClick()
                                                                                      End Sub
                     Dim result As DialogResult
                     ' Four names go into one showing of the dialog: a blank one, one with a
                     ' slash, "work", which differs from the existing "Work" only in case, and
                     ' "Home". A Reply() answers the message after each of the first three, so
                     ' only "Home" closes the dialog with OK.
                     WithDialogs(Sub() result = entry.ShowDialog(),
                                 typeName("   "), Reply(), typeName("a/b"), Reply(), typeName("work"), Reply(), typeName("Home"))
                     Assert.Equal(3, Messages.Count)
                     ' The second message is 210 followed by a space and the refused character, so
                     ' it names the character that was rejected.
                     Assert.Equal(form.Config.GetMessage(210) & " /", Messages(1))
                     Assert.Equal(DialogResult.OK, result)
                     Assert.Equal("Home", entry.InputText)
                 End Using
             End Sub)
    End Sub

End Class
