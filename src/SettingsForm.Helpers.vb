Partial Public Class SettingsForm
    Inherits Form

    ''' <summary>
    ''' Index of the selected group in GroupNames; a name no longer listed gives the default group 0.
    ''' </summary>
    Friend Function GetSelectedGroupIndex(data As SettingsManager.SettingsData) As Integer
        Return Math.Max(0, Array.IndexOf(data.GroupNames, data.SelectedGroupName))
    End Function

    ''' <summary>
    ''' Creates the settings folder, which the load lists before reading anything, and sets the
    ''' help texts 100-117 on their controls.
    ''' </summary>
    Private Sub cF_GroupInitialize()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Scale.EnvironmentFilePath))
        ToolTipHelp.SetToolTip(CheckBoxStartup, Config.GetMessage(100))
        ToolTipHelp.SetToolTip(CheckBoxAutoWait, Config.GetMessage(101))
        ToolTipHelp.SetToolTip(ButtonNew, Config.GetMessage(102))
        colLocation.ToolTipText = Config.GetMessage(103)
        colSize.ToolTipText = Config.GetMessage(104)
        colShortCutKey.ToolTipText = Config.GetMessage(105)
        colDelete.ToolTipText = Config.GetMessage(106)
        ToolTipHelp.SetToolTip(ButtonOK, Config.GetMessage(110))
        ToolTipHelp.SetToolTip(ButtonCancel, Config.GetMessage(111))
        ToolTipHelp.SetToolTip(ButtonExit, Config.GetMessage(112))
        ToolTipHelp.SetToolTip(ButtonRegist, Config.GetMessage(113))
        colProcessName.ToolTipText = Config.GetMessage(114)
        ToolTipHelp.SetToolTip(ComboBoxSettingsGroup, Config.GetMessage(115))
        ToolTipHelp.SetToolTip(ButtonAddSettingsGroup, Config.GetMessage(116))
        ToolTipHelp.SetToolTip(ButtonDelSettingsGroup, Config.GetMessage(117))
    End Sub

    ''' <summary>
    ''' Fills the group list from data, selects data's group as the active one and shows its rows.
    ''' </summary>
    Private Sub cF_GroupSet(data As SettingsManager.SettingsData, clearRows As Boolean)
        ComboBoxSettingsGroup.Items.Clear()
        ComboBoxSettingsGroup.Items.AddRange(data.GroupNames)
        Scale.SelectedGroupIndex = GetSelectedGroupIndex(data)
        ComboBoxSettingsGroup.SelectedIndex = Scale.SelectedGroupIndex
        If clearRows Then DataGridViewSettingArea.Rows.Clear()
        cF_SettingListShow(data)
    End Sub

    ''' <summary>
    ''' The four options from data, and one row per item of the selected group in the texts the
    ''' click and sort handlers read.
    ''' </summary>
    Private Sub cF_SettingListShow(data As SettingsManager.SettingsData)
        CheckBoxStartup.Checked = data.IsStartUp
        CheckBoxAutoWait.Checked = data.IsAutoWait
        CheckBoxStatusRelease.Checked = data.IsStatusReleased
        CheckBoxMultiProc.Checked = data.IsMultiProcess
        Dim group As SettingsManager.GroupSettings = data.Groups(GetSelectedGroupIndex(data))
        If group.AreaNames Is Nothing Then Exit Sub
        For i As Integer = 0 To group.AreaNames.Length - 1
            DataGridViewSettingArea.Rows.Add(group.AreaNames(i),
                                             PairText(group.PositionsX(i), group.PositionsY(i), 99999),
                                             PairText(group.SizesX(i), group.SizesY(i), 0),
                                             If(String.IsNullOrEmpty(group.ShortCutKeys(i)), "なし", group.ShortCutKeys(i)),
                                             If(String.IsNullOrEmpty(group.ProcessNames(i)), DefaultGroupName, group.ProcessNames(i)),
                                             "削除")
        Next
    End Sub

    ''' <summary>"120,   45" (the second number padded to four), or " - " when both are noneValue.</summary>
    Private Function PairText(first As Integer, second As Integer, noneValue As Integer) As String
        If first = noneValue And second = noneValue Then Return " - "
        Return CStr(first) & ", " & second.ToString.PadLeft(4, " "c)
    End Function

    ''' <summary>
    ''' Adds an empty item (no position, no size, no shortcut, default process) to the selected
    ''' group of EditedSettings and its row; with editName the new name cell is opened for typing.
    ''' </summary>
    Private Function AddSettingRow(dgv As DataGridView, editName As Boolean) As Boolean
        Try
            Dim index As Integer = GetSelectedGroupIndex(EditedSettings)
            AppendItem(EditedSettings.Groups(index).AreaNames, "")
            AppendItem(EditedSettings.Groups(index).ShortCutKeys, "")
            AppendItem(EditedSettings.Groups(index).SizesX, 0)
            AppendItem(EditedSettings.Groups(index).SizesY, 0)
            AppendItem(EditedSettings.Groups(index).PositionsX, 99999)
            AppendItem(EditedSettings.Groups(index).PositionsY, 99999)
            AppendItem(EditedSettings.Groups(index).ProcessNames, "")
            Dim row As Integer = dgv.Rows.Add("", " - ", " - ", "なし", DefaultGroupName, "削除")
            Scale.IsEdited = True
            If editName Then
                dgv.CurrentCell = dgv.Rows(row).Cells(0)
                dgv.BeginEdit(True)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub AppendItem(Of T)(ByRef values As T(), value As T)
        If values Is Nothing Then values = New T() {}
        ReDim Preserve values(values.Length)
        values(values.Length - 1) = value
    End Sub

    ''' <summary>
    ''' Hands the row's stored position and size to LocationDialog and puts it at that position;
    ''' a row without a position opens it centred on the screen.
    ''' </summary>
    Private Sub GridView_Location_Selected(mode As Integer, e As DataGridViewCellEventArgs)
        Dim group As SettingsManager.GroupSettings = EditedSettings.Groups(GetSelectedGroupIndex(EditedSettings))
        LocationDialog.LocationX = group.PositionsX(e.RowIndex)
        LocationDialog.LocationY = group.PositionsY(e.RowIndex)
        LocationDialog.ResultWidth = group.SizesX(e.RowIndex)
        LocationDialog.ResultHeight = group.SizesY(e.RowIndex)
        If LocationDialog.LocationX = 99999 And LocationDialog.LocationY = 99999 Then
            LocationDialog.StartPosition = FormStartPosition.CenterScreen
        Else
            LocationDialog.StartPosition = FormStartPosition.Manual
            LocationDialog.Location = New Point(LocationDialog.LocationX, LocationDialog.LocationY)
        End If
    End Sub

    ''' <summary>A hint over the grid that hides by itself after three seconds.</summary>
    Private Sub ShowToolTipAutoHide(text As String)
        ToolTipHelp.Show(text, DataGridViewSettingArea, DataGridViewSettingArea.PointToClient(Cursor.Position), 3000)
    End Sub

    ''' <summary>ScaleFactor = the DPI of the settings window's monitor / 96.</summary>
    Friend Sub RefreshScaleFactor()
        Dim dpiX As UInteger = 0
        Dim dpiY As UInteger = 0
        If WinApi.GetDpiForMonitor(WinApi.MonitorFromWindow(Me.Handle, 2), WinApi.MonitorDpiType.EffectiveDpi, dpiX, dpiY) = 0 AndAlso dpiX > 0 Then
            Scale.ScaleFactor = CSng(dpiX / 96)
        End If
    End Sub

    ''' <summary>The floating button at its saved place (the spot a release is compared with) and the settings window at its saved size.</summary>
    Private Sub cF_FormBoundsSet(pos As Point, size As Size)
        _magnetWindow.Location = New Point(LoadedSettings.IconX, LoadedSettings.IconY)
        Scale.ButtonPosition = _magnetWindow.Location
        Me.Size = New Size(LoadedSettings.FormWidth, LoadedSettings.FormHeight)
    End Sub

    ''' <summary>
    ''' Checks the serial typed ("ID-password") in Scale.LastError; a good one is kept in
    ''' EditedSettings, any other gives message 302.
    ''' </summary>
    Private Sub cF_FormRefresh()
        Dim separator As Integer = Scale.LastError.LastIndexOf("-"c)
        If separator > 0 AndAlso IsSerialValid(Scale.LastError.Substring(0, separator), Scale.LastError.Substring(separator + 1)) Then
            EditedSettings.SerialId = Scale.LastError.Substring(0, separator)
            EditedSettings.SerialPassword = Scale.LastError.Substring(separator + 1)
        Else
            DialogHelper.ShowMessage(Config.GetMessage(302), MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Shows the registered window when EditedSettings holds a serial that passes the check:
    ''' the serial panel, the two registered options and the group controls.
    ''' </summary>
    Private Sub cF_FormRedraw()
        If Not IsSerialValid(EditedSettings.SerialId, EditedSettings.SerialPassword) Then Exit Sub
        ReDim Scale.ScratchBuffer(6)
        LabelSerialID.Text = SettingsManager.SerialIdLabel & EditedSettings.SerialId
        PanelSerialID.Visible = True
        LabelSerialID.Visible = True
        CheckBoxStatusRelease.Visible = True
        CheckBoxMultiProc.Visible = True
        ComboBoxSettingsGroup.Visible = True
        ButtonAddSettingsGroup.Visible = True
        ButtonDelSettingsGroup.Visible = True
        ' The list label moves below the two options shown.
        Scale.RegisteredOptionsHeight = CheckBoxStatusRelease.Height + CheckBoxMultiProc.Height + 6
        LayoutControls(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The password is the first TokenLength hex digits of the HMAC-SHA256 of the ID, keyed with
    ''' the key material in a KeyBufferSize buffer.
    ''' </summary>
    Private Function IsSerialValid(id As String, password As String) As Boolean
        If String.IsNullOrEmpty(id) OrElse String.IsNullOrEmpty(password) Then Return False
        Dim key(SettingsManager.KeyBufferSize - 1) As Byte
        Dim material As Byte() = System.Text.Encoding.UTF8.GetBytes(SettingsManager.PrimaryKeyMaterial & SettingsManager.SecondaryKeyMaterial)
        Array.Copy(material, key, Math.Min(material.Length, key.Length))
        Using hmac As New System.Security.Cryptography.HMACSHA256(key)
            Dim hash As Byte() = hmac.ComputeHash(System.Text.Encoding.UTF8.GetBytes(id))
            If hash.Length <> SettingsManager.HashLength Then Return False
            Dim token As String = BitConverter.ToString(hash).Replace("-", "").Substring(0, SettingsManager.TokenLength)
            Return String.Equals(token, password, StringComparison.OrdinalIgnoreCase)
        End Using
    End Function

    ''' <summary>
    ''' With save, writes the main file (options and group 0), one file per other group and the
    ''' startup shortcut. Then shows data and, in standby, registers the active group's shortcuts.
    ''' </summary>
    Private Sub ApplySettings(data As SettingsManager.SettingsData, save As Boolean)
        If save Then
            Dim folder As String = IO.Path.GetDirectoryName(Scale.EnvironmentFilePath)
            Dim written As Boolean = DialogHelper.cF_SettingSet(Scale.EnvironmentFilePath, Config.ExportSettings(data, True))
            For i As Integer = 1 To data.GroupNames.Length - 1
                Dim groupData As SettingsManager.SettingsData = data
                groupData.SelectedGroupName = data.GroupNames(i)
                written = DialogHelper.cF_SettingSet(folder & IO.Path.DirectorySeparatorChar & SettingsManager.WindowPositionTag & "_" & data.GroupNames(i) & SettingsManager.DataFileExtension,
                                                     Config.ExportSettings(groupData, False)) AndAlso written
            Next
            If Not written Then DialogHelper.ShowMessage(Config.GetMessage(300), MessageBoxIcon.Error)

            ' Outside Windows there is no Startup folder; the desktop's autostart folder stands in.
            Dim startupFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
            If startupFolder = "" Then startupFolder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart")
            If data.IsStartUp Then
                If Not DialogHelper.Api.TryCreateShortcut(Application.ProductName, startupFolder) Then DialogHelper.ShowMessage(Config.GetMessage(200), MessageBoxIcon.Error)
            Else
                Try
                    IO.File.Delete(startupFolder & IO.Path.DirectorySeparatorChar & Application.ProductName & ".lnk")
                Catch ex As Exception
                    DialogHelper.ShowMessage(Config.GetMessage(207), MessageBoxIcon.Error)
                End Try
            End If
        End If
        cF_GroupSet(data, True)
        If Scale.IsWaiting Then RegisterActiveGroupHotkeys()
    End Sub

    ''' <summary>
    ''' Registers every shortcut of the active group of LoadedSettings, slot index = hotkey id;
    ''' the shortcuts that fail are listed after message 203.
    ''' </summary>
    Private Sub RegisterActiveGroupHotkeys()
        Dim group As SettingsManager.GroupSettings = LoadedSettings.Groups(Scale.SelectedGroupIndex)
        Dim failedKeys As String = ""
        ReDim Scale.KeyCodes(group.AreaNames.Length - 1)
        For i As Integer = 0 To Scale.KeyCodes.Length - 1
            Scale.KeyCodes(i) = CShort(i)
            If Not String.IsNullOrEmpty(group.ShortCutKeys(i)) AndAlso Not DialogHelper.SetHook(Scale.KeyCodes(i), group.ShortCutKeys(i)) Then
                failedKeys &= Environment.NewLine & group.ShortCutKeys(i)
            End If
        Next
        If failedKeys <> "" Then DialogHelper.ShowMessage(Config.GetMessage(203) & failedKeys, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Process pick: the first window of another process that comes to the foreground gives the
    ''' row its process name; Esc gives the default. Then the grid and the form are usable again.
    ''' </summary>
    Private Sub OnClickProcessTick(sender As Object, e As EventArgs) Handles TimerClickProcess.Tick
        Dim processName As String = Nothing
        Try
            If WinApi.GetAsyncKeyState(Keys.Escape) < 0 Then
                processName = ""
            Else
                Dim processId As Integer = 0
                WinApi.GetWindowThreadProcessId(WinApi.GetForegroundWindow(), processId)
                If processId <> 0 AndAlso processId <> Process.GetCurrentProcess().Id Then processName = Process.GetProcessById(processId).ProcessName
            End If
        Catch ex As Exception
        End Try
        If processName Is Nothing Then Exit Sub
        TimerClickProcess.Stop()
        EditedSettings.Groups(GetSelectedGroupIndex(EditedSettings)).ProcessNames(Scale.ProcessPickRow) = processName
        DataGridViewSettingArea.Rows(Scale.ProcessPickRow).Cells(4).Value = If(processName = "", DefaultGroupName, processName)
        Scale.IsEdited = True
        Scale.IsProcessPicked = True
        DataGridViewSettingArea.Enabled = True
        Me.Enabled = True
    End Sub

    Private Sub OnSettingsGroupSelected(sender As Object, e As EventArgs) Handles ComboBoxSettingsGroup.SelectionChangeCommitted
        EditedSettings.SelectedGroupName = CStr(ComboBoxSettingsGroup.SelectedItem)
        cF_GroupSet(EditedSettings, True)
    End Sub

    Private Sub OnAddSettingsGroupClick(sender As Object, e As EventArgs) Handles ButtonAddSettingsGroup.Click
        Using entry As New TextEntryForm With {.ScreenMode = TextEntryForm.ScreenKind.Default, .ExistingTexts = EditedSettings.GroupNames, .pForm = Me}
            If entry.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim blank As New SettingsManager.SettingsData
            Config.ApplyDefaultSettings(blank)
            AppendItem(EditedSettings.GroupNames, entry.InputText)
            AppendItem(EditedSettings.Groups, blank.Groups(0))
            EditedSettings.SelectedGroupName = entry.InputText
            cF_GroupSet(EditedSettings, True)
        End Using
    End Sub

    ''' <summary>Removes the selected group after question 209; the default group 0 stays.</summary>
    Private Sub OnDelSettingsGroupClick(sender As Object, e As EventArgs) Handles ButtonDelSettingsGroup.Click
        Dim index As Integer = GetSelectedGroupIndex(EditedSettings)
        If index = 0 Then Exit Sub
        If DialogHelper.MessageCommonDialogOK(Config.GetMessage(209), MessageBoxIcon.Question, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
        DialogHelper.RemoveArrayElement(index, EditedSettings.GroupNames)
        DialogHelper.RemoveArrayElement(index, EditedSettings.Groups)
        EditedSettings.SelectedGroupName = EditedSettings.GroupNames(0)
        cF_GroupSet(EditedSettings, True)
    End Sub

    ''' <summary>
    ''' A registered shortcut: the row whose id fired is arranged over every top-level window, and
    ''' each window ArrangeWindow enables is moved and sized.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WinApi.HotkeyMessage Then
            Scale.HotkeyRow = m.WParam.ToInt32()
            Dim windowHandles As New List(Of IntPtr)
            WinApi.EnumWindows(Function(hwnd, lParam)
                                   windowHandles.Add(hwnd)
                                   Return True
                               End Function, 0)
            DialogHelper.Api.WindowHandles = windowHandles.ToArray()
            Dim context As New ArrangeContext With {.Owner = Me, .ForegroundHandle = WinApi.GetForegroundWindow(),
                                                    .ThreadContext = New Threading.ThreadLocal(Of SettingsManager.NativeWindowData)}
            Threading.Tasks.Parallel.For(0, windowHandles.Count,
                Sub(index, loopState)
                    Try
                        context.ArrangeWindow(index, loopState)
                        Dim data As SettingsManager.NativeWindowData = context.ThreadContext.Value
                        If data.IsEnabled Then WinApi.MoveWindow(data.WindowHandle, data.LeftPosition, data.TopPosition, data.ScaledWidth, data.ScaledHeight, True)
                    Catch ex As Exception
                        ' A window that vanished or whose process cannot be read is skipped.
                    End Try
                End Sub)
        End If
        MyBase.WndProc(m)
    End Sub

End Class
