''' <summary>Rows, the position and size dialog, the shortcut dialog, the process pick and the help texts.</summary>
Public Class RowsTests

    ''' <summary>
    ''' Column indexes for ClickCell. They also match the fields of the "|"-joined strings from
    ''' Cells: 0 is the name, 1 the location, 2 the size, 3 the shortcut, 4 the process and 5 the
    ''' delete text.
    ''' </summary>
    Private Const LocationColumn As Integer = 1
    Private Const SizeColumn As Integer = 2
    Private Const ShortcutColumn As Integer = 3
    Private Const ProcessColumn As Integer = 4
    Private Const DeleteColumn As Integer = 5

    ''' <summary>
    ''' Starts from an empty list, so the row that New adds is row 0 of both the grid and group 0 of
    ''' EditedSettings.
    ''' </summary>
    <Fact>
    Public Sub RowsAreAddedRenamedInPlaceAndDeletedAfterTheQuestion()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 OpenSettings(form)
                 form.ButtonNew.PerformClick()
                 ' A new row has an empty name, " - " for its unset location and size, "なし" for no
                 ' shortcut, "デフォルト" for the default process and "削除" in its delete cell.
                 Assert.Equal({"| - | - |なし|デフォルト|削除"}, Cells(form))
                 ' New leaves the new row's name cell in edit mode, so text written to the editing
                 ' control and committed by EndEdit renames the row in place, and group 0's
                 ' AreaNames follows at once.
                 form.DataGridViewSettingArea.EditingControl.Text = "renamed"
                 form.DataGridViewSettingArea.EndEdit()
                 Assert.Equal({"renamed"}, form.EditedSettings.Groups(0).AreaNames)

                 form.colDelete.Width = 60
                 ' Answering No to the delete question keeps the row. The Yes below removes it
                 ' from the grid and from group 0's name and process arrays alike.
                 WithDialogs(Sub() ClickCell(form, DeleteColumn, 0), Reply(DialogResult.No))
                 Assert.Equal(1, form.DataGridViewSettingArea.Rows.Count)
                 WithDialogs(Sub() ClickCell(form, DeleteColumn, 0), Reply(DialogResult.Yes))
                 Assert.Empty(Cells(form))
                 Assert.Empty(form.EditedSettings.Groups(0).AreaNames)
                 Assert.Empty(form.EditedSettings.Groups(0).ProcessNames)
             End Sub)
    End Sub

    ''' <summary>At 64 rows, New shows 305 and adds nothing.</summary>
    <Fact>
    Public Sub NewIsRefusedAtSixtyFourRows()
        OnUi(Sub()
                 ' Each row is built as Row(index, name, shortcut, size X, size Y, position X,
                 ' position Y, process), and these 64 rows have no shortcut, size 0 by 0 and
                 ' position 99999, 99999.
                 Dim form As SettingsForm = StartWithSettings(Enumerable.Range(0, 64).Select(Function(i) Row(i, "r" & i, "", 0, 0, 99999, 99999, "")).ToArray())
                 OpenSettings(form)
                 ' OnNewClick checks Rows.Count >= 64 before AddSettingRow, so at exactly 64 it
                 ' shows 305 and returns, and the grid and AreaNames both stay at 64.
                 WithDialogs(Sub() form.ButtonNew.PerformClick(), Reply())
                 Assert.Equal({form.Config.GetMessage(305)}, Messages)
                 Assert.Equal(64, form.DataGridViewSettingArea.Rows.Count)
                 Assert.Equal(64, form.EditedSettings.Groups(0).AreaNames.Length)
             End Sub)
    End Sub

    ''' <summary>
    ''' Two rows differ in every field, so a sort that moved only the grid cells would leave the
    ''' arrays out of step.
    ''' </summary>
    <Fact>
    Public Sub SortingAColumnKeepsEachRowsValuesWithIt()
        OnUi(Sub()
                 Dim form As SettingsForm = StartWithSettings(Row(0, "placed", "[Ctrl]+A", 0, 0, 10, 20, "xmessage"), Row(1, "unplaced", "", 300, 200, 99999, 99999, ""))
                 OpenSettings(form)
                 ' After an ascending sort on the location column "unplaced" comes first, and
                 ' every array of group 0 is reordered to match, so 300 stays with "unplaced" and
                 ' "[Ctrl]+A" and "xmessage" stay with "placed".
                 form.DataGridViewSettingArea.Sort(form.colLocation, ComponentModel.ListSortDirection.Ascending)
                 With form.EditedSettings.Groups(0)
                     Assert.Equal({"unplaced", "placed"}, .AreaNames)
                     Assert.Equal({99999, 10}, .PositionsX)
                     Assert.Equal({99999, 20}, .PositionsY)
                     Assert.Equal({300, 0}, .SizesX)
                     Assert.Equal({"", "[Ctrl]+A"}, .ShortCutKeys)
                     Assert.Equal({"", "xmessage"}, .ProcessNames)
                 End With
             End Sub)
    End Sub

    ''' <summary>
    ''' Opens the location dialog from the location cell of a row with no position yet.
    ''' </summary>
    <Fact>
    Public Sub ThePositionDialogStoresWhereItWasMovedRoundedByItsButton()
        OnUi(Sub()
                 Dim form As SettingsForm = StartWithSettings(Row(0, "r", "", 0, 0, 99999, 99999, ""))
                 OpenSettings(form)
                 WithDialogs(Sub() ClickCell(form, LocationColumn, 0),
                             Sub(dialog)
                                 ' The dialog is moved to 403, 296 and the round button turns that
                                 ' into 400, 300, which is then stored and shown in the cell as
                                 ' "400,  300".
                                 dialog.Location = New Point(403, 296)
                                 form.LocationDialog.ButtonRndLocation.PerformClick()
                                 form.LocationDialog.ButtonOK.PerformClick()
                             End Sub)
                 Assert.Equal(400, form.EditedSettings.Groups(0).PositionsX(0))
                 Assert.Equal(300, form.EditedSettings.Groups(0).PositionsY(0))
                 Assert.Equal("400,  300", Cells(form)(0).Split("|"c)(1))

                 ' On reopening, the dialog starts at the stored 400, 300, and Escape closes it
                 ' without changing the stored X.
                 WithDialogs(Sub() ClickCell(form, LocationColumn, 0),
                             Sub(dialog)
                                 Assert.Equal(New Point(400, 300), dialog.Location)
                                 TypeInto(dialog, "Escape")
                             End Sub)
                 Assert.Equal(400, form.EditedSettings.Groups(0).PositionsX(0))
             End Sub)
    End Sub

    ''' <summary>Typed sizes are clamped to 50..32640 and rounded by the button; None (after
    ''' question 206) clears the size.</summary>
    <Fact>
    Public Sub TheSizeDialogStoresTheTypedSizeClampedAndRoundedAndNoneClearsIt()
        OnUi(Sub()
                 Dim form As SettingsForm = StartWithSettings(Row(0, "r", "", 0, 0, 99999, 99999, ""))
                 OpenSettings(form)
                 WithDialogs(Sub() ClickCell(form, SizeColumn, 0),
                             Sub(dialog)
                                 form.LocationDialog.TextBoxSizeWidth.Focus()
                                 ' TypeInto takes space-separated keys, and Tab leaves the box so
                                 ' the typed value is checked: 20 is raised to the minimum 50 and
                                 ' 40000 is lowered to the maximum 32640.
                                 TypeInto(dialog, "2 0 Tab")
                                 Assert.Equal("50", form.LocationDialog.TextBoxSizeWidth.Text)
                                 form.LocationDialog.TextBoxSizeWidth.Focus()
                                 TypeInto(dialog, "4 0 0 0 0 Tab")
                                 Assert.Equal("32640", form.LocationDialog.TextBoxSizeWidth.Text)
                                 form.LocationDialog.TextBoxSizeWidth.Focus()
                                 ' Width 444 and height 226 are typed; the round button makes them
                                 ' 440 and 230, the nearest ten in each case, and OK stores both.
                                 TypeInto(dialog, "4 4 4 Tab 2 2 6 Tab")
                                 form.LocationDialog.ButtonRndSize.PerformClick()
                                 form.LocationDialog.ButtonOK.PerformClick()
                             End Sub)
                 Assert.Equal(440, form.EditedSettings.Groups(0).SizesX(0))
                 Assert.Equal(230, form.EditedSettings.Groups(0).SizesY(0))
                 Assert.Equal("440,  230", Cells(form)(0).Split("|"c)(2))

                 ' None first asks question 206. Yes clears the size to 0, and the cell shows " -
                 ' " again.
                 WithDialogs(Sub() ClickCell(form, SizeColumn, 0),
                             Sub(dialog) form.LocationDialog.ButtonNone.PerformClick(),
                             Reply(DialogResult.Yes))
                 Assert.Equal({form.Config.GetMessage(206)}, Messages)
                 Assert.Equal(0, form.EditedSettings.Groups(0).SizesX(0))
                 Assert.Equal(" - ", Cells(form)(0).Split("|"c)(2))
             End Sub)
    End Sub

    ''' <summary>An arrow key at a frame below the dialog's minimum leaves the form's size as it
    ''' was; a width pasted into the box afterwards is still the one OK stores.</summary>
    <Fact>
    Public Sub ASizeChangedAfterAnArrowKeyAtTheSmallFrameIsTheOneStored()
        OnUi(Sub()
                 ' The row starts at width 200, so one Right arrow shows 201 in the width box.
                 Dim form As SettingsForm = StartWithSettings(Row(0, "r", "", 200, 150, 99999, 99999, ""))
                 OpenSettings(form)
                 WithDialogs(Sub() ClickCell(form, SizeColumn, 0),
                             Sub(dialog)
                                 TypeInto(dialog, "Right")
                                 Assert.Equal("201", form.LocationDialog.TextBoxSizeWidth.Text)
                                 ' Replacing the box's text with 250 after the arrow key still
                                 ' reaches EditedSettings, so OK reads the box rather than the
                                 ' size the key set.
                                 form.LocationDialog.TextBoxSizeWidth.SelectAll()
                                 form.LocationDialog.TextBoxSizeWidth.SelectedText = "250"
                                 form.LocationDialog.ButtonOK.PerformClick()
                             End Sub)
                 Assert.Equal(250, form.EditedSettings.Groups(0).SizesX(0))
             End Sub)
    End Sub

    ''' <summary>A key without modifier (202) and another row's key (205) are refused; None clears.</summary>
    <Fact>
    Public Sub TheShortcutDialogStoresAModifiedKeyOnly()
        OnUi(Sub()
                 ' Row 1 already holds "[Ctrl]+[Shift]+B", so typing that key on row 0 is a clash
                 ' with another row.
                 Dim form As SettingsForm = StartWithSettings(Row(0, "first", "", 0, 0, 99999, 99999, ""), Row(1, "second", "[Ctrl]+[Shift]+B", 0, 0, 99999, 99999, ""))
                 OpenSettings(form)
                 WithDialogs(Sub() ClickCell(form, ShortcutColumn, 0),
                             Sub(dialog)
                                 ' A plain "a" has no modifier and raises 202. Reply() closes that
                                 ' message and the shortcut dialog stays open for the next
                                 ' handler, and the clashing key then raises 205.
                                 TypeInto(dialog, "a")
                                 form.HookWindow.ButtonOK.PerformClick()
                             End Sub,
                             Reply(),
                             Sub(dialog)
                                 TypeInto(dialog, "ctrl+shift+b")
                                 form.HookWindow.ButtonOK.PerformClick()
                             End Sub,
                             Reply(),
                             Sub(dialog)
                                 ' Only this third key is accepted, and it is stored and shown as
                                 ' "[Ctrl]+[Shift]+A".
                                 TypeInto(dialog, "ctrl+shift+a")
                                 form.HookWindow.ButtonOK.PerformClick()
                             End Sub)
                 Assert.Equal({form.Config.GetMessage(202), form.Config.GetMessage(205)}, Messages)
                 Assert.Equal("[Ctrl]+[Shift]+A", form.EditedSettings.Groups(0).ShortCutKeys(0))
                 Assert.Equal("[Ctrl]+[Shift]+A", Cells(form)(0).Split("|"c)(3))

                 ' None on row 1 clears its key to an empty string, and the cell shows "なし".
                 WithDialogs(Sub() ClickCell(form, ShortcutColumn, 1), Sub(dialog) form.HookWindow.ButtonNone.PerformClick())
                 Assert.Equal("", form.EditedSettings.Groups(0).ShortCutKeys(1))
                 Assert.Equal("なし", Cells(form)(1).Split("|"c)(3))
             End Sub)
    End Sub

    ''' <summary>
    ''' Needs a real window of another process, started by StartTarget and driven with xdotool
    ''' commands through XDo.
    ''' </summary>
    <Fact>
    Public Sub TheProcessCellTakesTheNextForegroundProcessOrTheDefaultOnEscape()
        OnUi(Sub()
                 Dim target As Process = StartTarget(50, 600)
                 Try
                     Dim form As SettingsForm = StartWithSettings(Row(0, "r", "", 0, 0, 99999, 99999, ""))
                     OpenSettings(form)
                     ' Clicking the process cell disables the form while it waits for a window to
                     ' take the foreground.
                     ClickCell(form, ProcessColumn, 0)
                     Assert.True(WaitUntil(Function() Not form.Enabled))
                     ' Focusing the target's window ends the wait: its process name "xmessage" is
                     ' stored and shown, and the form is enabled again.
                     XDo("windowfocus " & TargetWindow(target).ToInt64())
                     Assert.True(WaitUntil(Function() form.Enabled))
                     Assert.Equal("xmessage", form.EditedSettings.Groups(0).ProcessNames(0))
                     Assert.Equal("xmessage", Cells(form)(0).Split("|"c)(4))

                     ClickCell(form, ProcessColumn, 0)
                     Assert.True(WaitUntil(Function() Not form.Enabled))
                     ' Escape pressed during the wait clears the process to "", shown as "デフォルト".
                     ' The key is released only after the form is enabled again.
                     XDo("keydown Escape")
                     Assert.True(WaitUntil(Function() form.Enabled))
                     XDo("keyup Escape")
                     Assert.Equal("", form.EditedSettings.Groups(0).ProcessNames(0))
                     Assert.Equal("デフォルト", Cells(form)(0).Split("|"c)(4))
                 Finally
                     ' Kills the target even when an assertion fails, so no window is left open
                     ' for the next run.
                     target.Kill()
                 End Try
             End Sub)
    End Sub

    ''' <summary>
    ''' Each help text is a Config message. The dialogs carry their own ToolTipHelp, and the process
    ''' column uses its ToolTipText rather than a ToolTip component.
    ''' </summary>
    <Fact>
    Public Sub TheControlsCarryTheirHelpTexts()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 Assert.Equal(form.Config.GetMessage(100), form.ToolTipHelp.GetToolTip(form.CheckBoxStartup))
                 Assert.Equal(form.Config.GetMessage(102), form.ToolTipHelp.GetToolTip(form.ButtonNew))
                 Assert.Equal(form.Config.GetMessage(114), form.colProcessName.ToolTipText)
                 Assert.Equal(form.Config.GetMessage(117), form.ToolTipHelp.GetToolTip(form.ButtonDelSettingsGroup))
                 Assert.Equal(form.Config.GetMessage(109), form.LocationDialog.ToolTipHelp.GetToolTip(form.LocationDialog.ButtonRndSize))
                 Assert.Equal(form.Config.GetMessage(105), form.HookWindow.ToolTipHelp.GetToolTip(form.HookWindow.ButtonNone))
             End Sub)
    End Sub

End Class
