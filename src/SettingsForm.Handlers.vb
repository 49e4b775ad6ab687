' Handles the floating run button window, the registration dialog and the settings form. A mouse
' release on the run button counts as a click only if the window is still near
' Scale.ButtonPosition. A click or the Space key toggles Scale.IsWaiting: going on registers one
' keyboard hook per non-empty shortcut of the selected group, and going off releases every slot in
' Scale.KeyCodes. Settings edits go into EditedSettings only; OK copies them into LoadedSettings
' and applies them, while Cancel copies LoadedSettings back over them. Exit unregisters the
' handlers, releases the hooks, closes every window and ends the process.
Imports System.IO

Partial Public Class SettingsForm
    Inherits Form

    Private Sub OnRunButtonMouseUp(sender As Object, e As EventArgs)
        Try
            Dim failedNames As String = ""

            ' The release is a click only when the window is within 10 pixels of ButtonPosition on
            ' both axes. With ButtonPosition (100, 100), a window at (105, 98) has offsets 5 and
            ' 2, so it snaps back and may toggle. A window at (120, 100) has an X offset of 20, so
            ' it is a drag and the else branch runs.
            If Math.Abs(_magnetWindow.Location.X - Scale.ButtonPosition.X) <= 10 And Math.Abs(_magnetWindow.Location.Y - Scale.ButtonPosition.Y) <= 10 Then
                _magnetWindow.Location = New Point(Scale.ButtonPosition.X, Scale.ButtonPosition.Y)
                ' Toggling needs the left button, with neither IsSettingsShown nor IsWaitEnabled
                ' set.
                If Scale.PressedButton = MouseButtons.Left And Not Scale.IsSettingsShown AndAlso Not Scale.IsWaitEnabled Then
                    ' Turning waiting off releases every slot, including slots that never got a
                    ' hook, and shows the normal image again.
                    If Scale.IsWaiting Then
                        Scale.IsWaiting = False
                        ' Every slot is passed to ReleaseHook.
                        For i As Integer = 0 To Scale.KeyCodes.Length - 1
                            DialogHelper.ReleaseHook(Scale.KeyCodes(i))
                        Next
                        _magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Normal.ToBitmap
                    ElseIf Not Scale.IsWaiting Then
                        Scale.IsWaiting = True
                        Dim allHooked = True
                        ' The loop below fills KeyCodes by ShortCutKeys index, so the selected
                        ' group needs no more ShortCutKeys than AreaNames.
                        ReDim Scale.KeyCodes(LoadedSettings.Groups(Scale.SelectedGroupIndex).AreaNames.Length - 1)
                        For i As Integer = 0 To LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys.Length - 1
                            ' Slot i holds the id i, and ReleaseHook later gets these same ids.
                            ' With three area names and two shortcuts, ReDim gives a zeroed array,
                            ' so KeyCodes ends as {0, 1, 0}.
                            Scale.KeyCodes(i) = CType(i, Int16)
                            ' Empty shortcuts still get a slot but no hook.
                            If Not String.IsNullOrEmpty(LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys(i)) Then
                                If Not DialogHelper.SetHook(Scale.KeyCodes(i), LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys(i)) Then
                                    ' allHooked also marks the first failure: the first failed
                                    ' name starts the list and later ones are added after a
                                    ' newline. Failures on "A" and then "B" give "A", a newline,
                                    ' then "B".
                                    If allHooked Then
                                        failedNames = LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys(i)
                                    Else
                                        failedNames = failedNames & Environment.NewLine & LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys(i)
                                    End If
                                    allHooked = False
                                End If
                            End If
                        Next
                        ' One failed shortcut per line follows message 203.
                        If Not allHooked Then DialogHelper.ShowMessage(Config.GetMessage(203) + Environment.NewLine + failedNames, MessageBoxIcon.Error)
                        _magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Wait.ToBitmap
                    End If
                End If
            Else
                ' On a drag, the cursor position is stored in Scale for the next click test and in
                ' EditedSettings, so an OK commit carries it into LoadedSettings.
                Scale.ButtonPosition.X = MousePosition.X
                Scale.ButtonPosition.Y = MousePosition.Y
                EditedSettings.IconX = MousePosition.X
                EditedSettings.IconY = MousePosition.Y
            End If
            Scale.PressedButton = MouseButtons.None
        Catch ex As Exception
            DialogHelper.ShowMessage(ex.Message, MessageBoxIcon.Error)
        Finally
            ' PressedButton is cleared here too, so it is reset even after an exception. Refresh
            ' repaints the window with the new position or image.
            Scale.PressedButton = MouseButtons.None
            _magnetWindow.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the same way as a click but does not check IsSettingsShown. On failure it shows
    ''' message 203 alone, without the names of the failed shortcuts.
    ''' </summary>
    Private Sub OnRunButtonKeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = Space(1) AndAlso Not Scale.IsWaitEnabled Then
            If Scale.IsWaiting Then
                Scale.IsWaiting = False
                For i As Integer = 0 To Scale.KeyCodes.Length - 1
                    DialogHelper.ReleaseHook(Scale.KeyCodes(i))
                Next
                _magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Normal.ToBitmap
            ElseIf Not Scale.IsWaiting Then
                Scale.IsWaiting = True
                Dim allHooked = True
                ReDim Scale.KeyCodes(LoadedSettings.Groups(Scale.SelectedGroupIndex).AreaNames.Length - 1)
                For i As Integer = 0 To LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys.Length - 1
                    Scale.KeyCodes(i) = CType(i, Int16)
                    If Not String.IsNullOrEmpty(LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys(i)) Then
                        If Not DialogHelper.SetHook(Scale.KeyCodes(i), LoadedSettings.Groups(Scale.SelectedGroupIndex).ShortCutKeys(i)) Then allHooked = False
                    End If
                Next
                If Not allHooked Then DialogHelper.ShowMessage(Config.GetMessage(203), MessageBoxIcon.Error)
                _magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Wait.ToBitmap
            End If
        End If
    End Sub
    Private Sub OnSerialOkClick(sender As Object, e As EventArgs)
        ' The entered serial text is stored in Scale.LastError; only an empty value leads to the
        ' warning branch.
        Scale.LastError = _registrationForm.TextBoxSerial.Text
        Try
            If Not String.IsNullOrEmpty(Scale.LastError) Then
                Config.RaiseStartup()
                ' Exit is raised only when both SerialId and SerialPassword are non-empty after
                ' startup has been raised.
                If Not String.IsNullOrEmpty(EditedSettings.SerialId) And Not String.IsNullOrEmpty(EditedSettings.SerialPassword) Then Config.RaiseExit()
                If Scale.ScratchBuffer.Length = 7 Then DialogHelper.ShowMessage(Config.GetMessage(777), MessageBoxIcon.Information)
            Else
                DialogHelper.ShowMessage(Config.GetMessage(302), MessageBoxIcon.Warning)
            End If
        Catch ex As Exception

        Finally
            ' The dialog is hidden on every path, including after a swallowed exception.
            _registrationForm.Visible = False
        End Try
    End Sub
    Private Sub ReleaseHandlersAndClose(sender As Object, e As EventArgs) Handles ButtonExit.Click
        Try
            ' Removing the handlers has its own Try, so a failure here still lets the hooks be
            ' released and the windows be closed.
            RemoveHandler _magnetWindow.ButtonRun.MouseDown, AddressOf OnRunButtonMouseDown
            RemoveHandler _magnetWindow.ButtonRun.MouseMove, AddressOf OnRunButtonMouseMove
            RemoveHandler _magnetWindow.ButtonRun.MouseUp, AddressOf OnRunButtonMouseUp
            RemoveHandler _magnetWindow.ButtonRun.KeyPress, AddressOf OnRunButtonKeyPress
            RemoveHandler _registrationForm.ButtonOK.Click, AddressOf OnSerialOkClick

        Catch ex As Exception

        End Try

        Try
            ' Hooks are released before any window closes. End in the Finally stops the process
            ' even if one of the Close calls throws.
            For i As Integer = 0 To Scale.KeyCodes.Length - 1
                DialogHelper.ReleaseHook(Scale.KeyCodes(i))
            Next
            HookWindow.Close()
            LocationDialog.Close()
            _registrationForm.Close()
            _magnetWindow.Close()
            Me.Close()
        Catch ex As Exception

        Finally
            End
        End Try
    End Sub
    Private Sub OnOkClick(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Try
            ' When ScratchBuffer is shorter than 7, a grid with more than one row rejects the
            ' commit with message 304. Otherwise the default group at index 0 is forced.
            If Scale.ScratchBuffer.Length < 7 Then
                If DataGridViewSettingArea.Rows.Count > 1 Then
                    DialogHelper.ShowMessage(Config.GetMessage(304), MessageBoxIcon.Error)
                    Exit Sub
                Else
                    EditedSettings.SelectedGroupName = DefaultGroupName
                    Scale.SelectedGroupIndex = 0
                End If
            End If
            ' A group that is in LoadedSettings but not in EditedSettings has its per-group file
            ' deleted from the folder of EnvironmentFilePath. Group "Work" maps to
            ' MagPositionOfWindowEnv_Work.dat. A failed delete shows its error and the loop goes
            ' on with the next group.
            For Each groupName As String In LoadedSettings.GroupNames.Except(EditedSettings.GroupNames).ToArray()
                Try
                    File.Delete(Path.GetDirectoryName(Scale.EnvironmentFilePath) + Path.DirectorySeparatorChar + "MagPositionOfWindowEnv_" & groupName & ".dat")
                Catch ex As Exception
                    DialogHelper.ShowMessage(ex.Message, MessageBoxIcon.Error)
                End Try
            Next
            ' The edited groups are copied into LoadedSettings twice, with the flag False and then
            ' True. The result is then applied with True and used to rescale the run window.
            Config.CopySettingsGroups(EditedSettings, LoadedSettings, False)
            Config.CopySettingsGroups(EditedSettings, LoadedSettings, True)
            ApplySettings(LoadedSettings, True)
            _magnetWindow.ApplyDpiScale(Scale.ScaleFactor)
            Scale.IsSettingsShown = False
            Me.Visible = False
        Catch ex As Exception
            DialogHelper.ShowMessage(ex.Message, MessageBoxIcon.Error)
        End Try
        ' This sits outside the Try, so while hooks are active the button shows the wait image
        ' even when the commit failed.
        If Scale.IsWaiting Then _magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Wait.ToBitmap
    End Sub
    Private Sub OnCancelClick(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' This mirrors OK in the other direction: LoadedSettings overwrites the edits and is
        ' applied with False, so the dialog's changes are discarded.
        Config.CopySettingsGroups(LoadedSettings, EditedSettings, False)
        Config.CopySettingsGroups(LoadedSettings, EditedSettings, True)
        ApplySettings(LoadedSettings, False)
        Scale.IsSettingsShown = False
        Me.Visible = False
        If Scale.IsWaiting Then _magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Wait.ToBitmap
    End Sub
    Private Sub RefreshVisibility(sender As Object, e As EventArgs) Handles Me.Activated, Me.Shown
        ' The window stays shown only while IsSettingsShown is set; OK and Cancel clear it.
        ' Shown hides it at start too where no window manager activates it (Mono on bare X).
        Me.Visible = Scale.IsSettingsShown
        ' TopMost is turned off after the first activation or show and stays off.
        If Me.TopMost Then Me.TopMost = False
    End Sub
    Private Sub OnStartupCheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxStartup.CheckedChanged
        ' Checkbox handlers write only to EditedSettings; nothing reaches LoadedSettings until OK.
        EditedSettings.IsStartUp = CheckBoxStartup.Checked
    End Sub
    Private Sub OnStatusReleaseCheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxStatusRelease.CheckedChanged
        EditedSettings.IsStatusReleased = CheckBoxStatusRelease.Checked
    End Sub
    Private Sub OnMultiProcCheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxMultiProc.CheckedChanged
        EditedSettings.IsMultiProcess = CheckBoxMultiProc.Checked
    End Sub
    Private Sub OnAutoWaitCheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAutoWait.CheckedChanged
        EditedSettings.IsAutoWait = CheckBoxAutoWait.Checked
    End Sub
    Private Sub OpenVendorPage(sender As Object, e As EventArgs) Handles LabelSerialID.Click
        Try
            ' A failure to start the process is ignored.
            Process.Start("https://software.example/soft/window-positioner.html")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetHandCursor(sender As Object, e As MouseEventArgs) Handles LabelSerialID.MouseMove
        Try
            ' The hand cursor marks the label as clickable while the mouse is over it;
            ' SetArrowCursor restores the arrow when it leaves.
            Me.Cursor = Cursors.Hand
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetArrowCursor(sender As Object, e As EventArgs) Handles LabelSerialID.MouseLeave
        Try
            Me.Cursor = Cursors.Arrow
        Catch ex As Exception

        End Try
    End Sub
    Private Sub OnSettingAreaCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
        Try
            Dim groupIndex As Integer = GetSelectedGroupIndex(EditedSettings)
            ' Only edits in column 0 are copied, into the area name at the same row index in the
            ' selected group of EditedSettings. An out-of-range row is swallowed by the empty
            ' Catch.
            If DataGridViewSettingArea.Rows.Count > 0 AndAlso e.ColumnIndex = 0 Then
                EditedSettings.Groups(groupIndex).AreaNames(e.RowIndex) = CStr(DataGridViewSettingArea.Rows(e.RowIndex).Cells(0).Value)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
