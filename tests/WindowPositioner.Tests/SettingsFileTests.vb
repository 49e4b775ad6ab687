''' <summary>Saving and reading back, and the startup shortcut, through OK, Cancel and the load.</summary>
Public Class SettingsFileTests

    ''' <summary>
    ''' Drags the floating button, adds a named row, sets its place and the options, resizes the
    ''' window and presses OK. It then restarts on the same folder without writing any lines, so
    ''' everything checked afterwards comes from what OK saved.
    ''' </summary>
    <Fact>
    Public Sub WhatOkSavesIsThereAfterARestart()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 ' The drag starts 10,10 inside the run button, in screen coordinates, so the
                 ' mouse-down lands on the button itself.
                 Dim start As Point = FloatingButton().ButtonRun.PointToScreen(New Point(10, 10))
                 XDo("mousemove " & start.X & " " & start.Y & " mousedown 1 mousemove 300 200 mouseup 1")
                 ' The pointer ends at absolute 300,200, and the test expects IconX to equal that
                 ' end X. WaitUntil pumps messages so the drag handlers can update EditedSettings
                 ' before OK.
                 Assert.True(WaitUntil(Function() form.EditedSettings.IconX = 300))
                 OpenSettings(form)
                 ' ButtonNew must leave the new row's first cell in edit mode, or EditingControl
                 ' is Nothing here. EndEdit commits the typed text as the area name.
                 form.ButtonNew.PerformClick()
                 form.DataGridViewSettingArea.EditingControl.Text = "saved"
                 form.DataGridViewSettingArea.EndEdit()
                 form.EditedSettings.Groups(0).PositionsX(0) = 120
                 form.EditedSettings.Groups(0).PositionsY(0) = 45
                 form.CheckBoxAutoWait.Checked = True
                 ' The window size is part of what OK saves; it is checked after the restart.
                 form.Size = New Size(900, 600)
                 form.ButtonOK.PerformClick()

                 form = Restart(form)
                 Assert.True(form.LoadedSettings.IsAutoWait)
                 ' With AutoWait saved as on, the restarted program goes into standby during its
                 ' load.
                 Assert.True(form.Scale.IsWaiting)
                 ' A fresh folder has no rows, so the new one is the only row. Its size column
                 ' shows " - " because the size was left unset.
                 Assert.Equal({"saved|120,   45| - |なし|デフォルト|削除"}, Cells(form))
                 Assert.Equal(New Point(300, 200), FloatingButton().Location)
                 Assert.Equal(New Size(900, 600), form.Size)
                 ' A right click after a start opens the settings without moving the saved place.
                 OpenSettings(form)
                 form.ButtonOK.PerformClick()
                 Assert.Contains("IN,IconPointX=300", IO.File.ReadAllLines(MainFile(form)))
             End Sub)
    End Sub

    ''' <summary>
    ''' Starts with one saved row, then adds a row and ticks the startup option. Cancel must undo
    ''' both in the model and in the grid.
    ''' </summary>
    <Fact>
    Public Sub CancelDropsTheEdits()
        OnUi(Sub()
                 ' Size 0,0 and place 99999,99999 are the unset values; both columns show " - ".
                 Dim form As SettingsForm = StartWithSettings(Row(0, "kept", "", 0, 0, 99999, 99999, ""))
                 OpenSettings(form)
                 form.ButtonNew.PerformClick()
                 form.CheckBoxStartup.Checked = True
                 form.ButtonCancel.PerformClick()
                 ' A length of 1 shows the row ButtonNew added is gone from EditedSettings, not
                 ' only from the grid.
                 Assert.Equal(1, form.EditedSettings.Groups(0).AreaNames.Length)
                 Assert.False(form.EditedSettings.IsStartUp)
                 Assert.Equal({"kept| - | - |なし|デフォルト|削除"}, Cells(form))
             End Sub)
    End Sub

    ''' <summary>Another software's file (306) and a bad item key (307) both start with the defaults.</summary>
    <Fact>
    Public Sub AFileTheImportRefusesStartsWithTheDefaults()
        OnUi(Sub()
                 ' Each refused line gets a fresh folder, because StartWithSettings makes a new
                 ' one on every pass.
                 For Each refused As String In {"ST,Software=OtherSoftware", "ST,AreaNameXX=bad"}
                     ' AutoWait=ON comes before the refused line, yet it must not be applied. The
                     ' whole file is dropped, not just the lines after the bad one.
                     Dim form As SettingsForm = StartWithSettings({"BL,AutoWait=ON", refused}, Row(0, "row", "", 0, 0, 99999, 99999, ""))
                     Assert.False(form.LoadedSettings.IsAutoWait, refused)
                     ' The row's lines are dropped along with the rest of the file.
                     Assert.Empty(form.LoadedSettings.Groups(0).AreaNames)
                     ' The program still starts and shows its button on the defaults.
                     Assert.True(FloatingButton().Visible)
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub AGroupFileIsMergedAsAGroupAndWrittenBackByOk()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 ' The group file sits in the same folder as the main file.
                 Dim groupFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(MainFile(form)), "MagPositionOfWindowEnv_Work.dat")
                 ' The group file names itself "Work"; its one row belongs to process xmessage.
                 WriteSettings(groupFile, {"ST,SettingsGroupName=Work"}.Concat(Row(0, "w", "", 0, 0, 10, 20, "xmessage")).ToArray())
                 ' The main file keeps its own row "d" and selects the group by name.
                 form = Restart(form, {"ST,SelectGroupName=Work"}.Concat(Row(0, "d", "", 0, 0, 99999, 99999, "")).ToArray())
                 ' The main file's default group stays first and the merged group is appended
                 ' after it.
                 Assert.Equal({"デフォルト", "Work"}, form.LoadedSettings.GroupNames)
                 Assert.Equal({"d"}, form.LoadedSettings.Groups(0).AreaNames)
                 Assert.Equal({"xmessage"}, form.LoadedSettings.Groups(1).ProcessNames)
                 ' Index 1 follows from SelectGroupName=Work matching the second group.
                 Assert.Equal(1, form.Scale.SelectedGroupIndex)

                 ' The file is deleted first, so the assertion below passes only if OK wrote the
                 ' group file again.
                 IO.File.Delete(groupFile)
                 OpenSettings(form)
                 form.ButtonOK.PerformClick()
                 Assert.Contains("ST,ProcessName00=xmessage", IO.File.ReadAllLines(groupFile))
             End Sub)
    End Sub

    <Fact>
    Public Sub AFailedWriteShowsMessage300()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 ' A directory created at the main file's path makes the write fail.
                 IO.Directory.CreateDirectory(MainFile(form))
                 OpenSettings(form)
                 ' One Reply step answers the single message box the failed save opens, and
                 ' records its text.
                 WithDialogs(Sub() form.ButtonOK.PerformClick(), Reply())
                 Assert.Equal({form.Config.GetMessage(300)}, Messages)
             End Sub)
    End Sub

    <Fact>
    Public Sub TheStartupOptionMakesAndRemovesTheShortcut()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 ' The autostart folder sits under the XDG config home that StartProgram set.
                 Dim autostart As String = IO.Path.Combine(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), "autostart")
                 OpenSettings(form)
                 form.CheckBoxStartup.Checked = True
                 form.ButtonOK.PerformClick()
                 ' Single fails unless OK left exactly one .lnk file there.
                 Dim shortcut As String = IO.Directory.GetFiles(autostart, "*.lnk").Single()
                 Assert.Equal(Application.ExecutablePath, form.DialogHelper.Api.GetShortcutTarget(shortcut))
                 OpenSettings(form)
                 form.CheckBoxStartup.Checked = False
                 form.ButtonOK.PerformClick()
                 ' Unticking and pressing OK removes the same shortcut file.
                 Assert.False(IO.File.Exists(shortcut))
             End Sub)
    End Sub

End Class

''' <summary>Exit, on the program started as its users start it.</summary>
Public Class ProgramTests

    ''' <summary>The centre of the first window named name on the screen, from xwininfo.</summary>
    Private Shared Function WindowCentre(name As String) As Point
        ' xwininfo -root -tree lists every window with its quoted name and its geometry.
        Dim info As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using tool As Process = Process.Start(info)
            ' First throws InvalidOperationException when no line holds the name. The caller
            ' catches it and retries until the window is mapped.
            Dim line As String = tool.StandardOutput.ReadToEnd().Split(ControlChars.Lf).First(Function(l) l.Contains("""" & name & """"))
            ' Groups 1 and 2 are width and height; groups 3 and 4 are the absolute origin after
            ' the whitespace. For "80x25+10+5  +410+305" the centre is (410 + 40, 305 + 12) =
            ' (450, 317), using integer division.
            Dim match As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(line, "(\d+)x(\d+)[+-]-?\d+[+-]-?\d+\s+\+(-?\d+)\+(-?\d+)")
            Return New Point(CInt(match.Groups(3).Value) + CInt(match.Groups(1).Value) \ 2, CInt(match.Groups(4).Value) + CInt(match.Groups(2).Value) \ 2)
        End Using
    End Function

    ''' <summary>
    ''' Runs the real executable under mono as a separate process, on a config home of its own.
    ''' </summary>
    <Fact>
    Public Sub ExitEndsTheProgramAndReleasesItsShortcuts()
        OnUi(Sub()
                 Dim home As String = NewConfigHome()
                 ' AutoWait=ON makes the program take Ctrl+Shift+E as soon as it loads; the button
                 ' is placed at 100,100.
                 WriteSettings(IO.Path.Combine(home, "cfg\WindowPositioner\WindowPositionerEnv.dat"),
                               {"BL,AutoWait=ON", "IN,IconPointX=100", "IN,IconPointY=100"}.Concat(Row(0, "r", "[Ctrl]+[Shift]+E", 0, 0, 99999, 99999, "")).ToArray())
                 Dim start As New ProcessStartInfo("mono", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowPositioner.exe")) With {.UseShellExecute = False}
                 start.EnvironmentVariables("XDG_CONFIG_HOME") = home & "/cfg"
                 ' The probe window belongs to the test process, so its registration attempt tells
                 ' whether the other process holds the key.
                 Dim probe As New Form()
                 Dim keyIsFree As Func(Of Boolean) = Function() ShortcutIsFree(probe.Handle, Keys.E)
                 Using program As Process = Process.Start(start)
                     Try
                         ' The shortcut being taken is the sign that the program has loaded. The
                         ' 20 s allow for the mono start-up.
                         Assert.True(WaitUntil(Function() Not keyIsFree(), 20000), "the program did not take its shortcut")
                         ' 117,117 is inside the button saved at 100,100; button 3 is a right
                         ' click.
                         XDo("mousemove 117 117 click 3")
                         ' Each try finds the window named "終了", clicks its centre and waits 500
                         ' ms for the exit. A failed lookup returns False, so the loop tries again
                         ' for up to 10 s.
                         Assert.True(WaitUntil(Function()
                                                   Try
                                                       Dim button As Point = WindowCentre("終了")
                                                       XDo("mousemove " & button.X & " " & button.Y & " click 1")
                                                       Return program.WaitForExit(500)
                                                   Catch ex As InvalidOperationException
                                                       Return False
                                                   End Try
                                               End Function, 10000), "the program did not end")
                         ' Once the process has ended, its shortcut can be taken again.
                         Assert.True(keyIsFree())
                     Finally
                         ' Killing in Finally keeps a failed run from leaving the program alive
                         ' with the shortcut held for later tests.
                         If Not program.HasExited Then program.Kill()
                     End Try
                 End Using
             End Sub)
    End Sub

End Class
