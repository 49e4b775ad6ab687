' Settings window that, on load, reads the environment file and every extra settings file in the
' same folder into LoadedSettings, then copies the result into EditedSettings. It also builds the
' floating button window and the hidden helper dialogs. The Load handler also blocks a second
' instance unless multi-process is allowed and sets the waiting state. The floating button's
' handlers then drive the program: a left drag moves the button, and a right click releases the
' key hooks and shows this window filled from LoadedSettings.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class SettingsForm
	Inherits System.Windows.Forms.Form

#Region "Const"
#Region "定数(画面項目)"
	Private Const RightMargin As Integer = 35
	Private Const ButtonGap As Integer = 11

	Private Const GridRightMargin As Integer = 56
	Private Const CheckBoxIndent As Integer = 33
	Private Const SettingNameHeaderText As String = "設定名"
	Private Const LocationHeaderText As String = "位置(X, Y)"
	Private Const SizeHeaderText As String = "サイズ(W, H)"
	Private Const ShortcutKeyHeaderText As String = "割当キー"
	Private Const TargetProcessHeaderText As String = "対象プロセス"
	Private Const DefaultGroupName As String = "デフォルト"
	Private Const ActiveStatusText As String = "設定中"

#End Region

#End Region

	Friend DialogHelper As MessageNotifier
	Friend Config As SettingsManager
	''' <summary>
	''' Shadows hides the inherited Form.Scale member, so Me.Scale anywhere in this class means this
	''' environment field.
	''' </summary>
	Friend Shadows Scale As SettingsManager.EnvironmentInfo
	Friend LoadedSettings As SettingsManager.SettingsData
	''' <summary>
	''' Filled from LoadedSettings at startup and again on each right click of the floating button.
	''' </summary>
	Friend EditedSettings As SettingsManager.SettingsData
	''' <summary>
	''' True only while the Load handler is running: it is set partway through and cleared in
	''' Finally, whether or not loading succeeded.
	''' </summary>
	Private _isInitialized As Boolean
	Friend LocationDialog As AreaSetForm
	Friend HookWindow As ShortcutKeyForm
	Private _magnetWindow As FloatingButtonForm
	Private _registrationForm As RegistrationForm
	Private _components As System.ComponentModel.IContainer

	Public Sub New()
		InitializeComponent()
	End Sub

	<STAThread()>
	Public Shared Sub Main()
		' Runs the message loop on the STA thread until this form closes.
		Application.Run(New SettingsForm())
	End Sub

#Region "Event"

	''' <summary>
	''' フォーム開始
	''' </summary>
	''' <param name="sender">イベントソース</param>
	''' <param name="e">イベントデータ</param>
	Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

		Dim _DicKeyAndValue As Dictionary(Of String, String) = New Dictionary(Of String, String)
		Try
			Me.DialogHelper = New MessageNotifier(Me)

			Me.Config = New SettingsManager(Me)

			' Defaults go into both copies before any file is read, so a missing environment file
			' leaves LoadedSettings at its defaults.
			Me.Config.ApplyDefaultSettings(Me.LoadedSettings)
			Me.Config.ApplyDefaultSettings(Me.EditedSettings)
			Me.Config.LoadEnvironment(Me.Scale)
			' These callbacks are stored before RaiseExit and RaiseBoundsSet are called at the end
			' of this handler.
			Me.Config.BoundsSetHandler = New SetBoundsCallback(AddressOf Me.cF_FormBoundsSet)
			Me.Config.StartupHandler = New RefreshCallback(AddressOf Me.cF_FormRefresh)
			Me.Config.ExitHandler = New RedrawCallback(AddressOf Me.cF_FormRedraw)
			Me._isInitialized = True
			Me.Scale.WindowSize = Me.MinimumSize
			Me.Text = Application.ProductName & " Ver" & Application.ProductVersion

			Me.cF_GroupInitialize()
			Me.Icon = ResourceAccessor.Normal
			'Size
			Me.Size = New Size(Screen.FromPoint(Me.Location).Bounds.Width / 3, Screen.FromPoint(Me.Location).Bounds.Height / 3)
			'DataGridViewSetting
			Me.DataGridViewSettingArea.RowTemplate.Height = 24
			Me.DataGridViewSettingArea.Font = New Font("ＭＳ ゴシック", 12)

			WinApi.SetProcessDpiAwareness(WinApi.DpiAwareness.ProcessPerMonitorDpiAware)

			'画面調整
			Call ScaleControlSizes(Nothing, Nothing)

			_magnetWindow = New FloatingButtonForm
			_magnetWindow.Icon = ResourceAccessor.Normal
			Me._magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Normal.ToBitmap
			_magnetWindow.ApplyDpiScale(Me.Scale.ScaleFactor)
			AddHandler Me._magnetWindow.ButtonRun.MouseDown, AddressOf OnRunButtonMouseDown
			AddHandler Me._magnetWindow.ButtonRun.MouseMove, AddressOf OnRunButtonMouseMove
			AddHandler Me._magnetWindow.ButtonRun.MouseUp, AddressOf OnRunButtonMouseUp
			AddHandler Me._magnetWindow.ButtonRun.KeyPress, AddressOf OnRunButtonKeyPress

			'フォーム表示
			Me._magnetWindow.Show()

			'座標調整用のグローバル変数
			Me.LocationDialog = New AreaSetForm
			' The dialogs are created once, hidden, and reused.
			Me.LocationDialog.Visible = False
			Me.LocationDialog.Icon = ResourceAccessor.Normal
			Me.LocationDialog.ToolTipHelp.SetToolTip(Me.LocationDialog.ButtonNone, Me.Config.GetMessage(105))
			Me.LocationDialog.ToolTipHelp.SetToolTip(Me.LocationDialog.ButtonOK, Me.Config.GetMessage(110))
			Me.LocationDialog.ToolTipHelp.SetToolTip(Me.LocationDialog.ButtonCancel, Me.Config.GetMessage(111))
			Me.LocationDialog.ToolTipHelp.SetToolTip(Me.LocationDialog.ButtonRndLocation, Me.Config.GetMessage(109))
			Me.LocationDialog.ToolTipHelp.SetToolTip(Me.LocationDialog.ButtonRndSize, Me.Config.GetMessage(109))

			Me.HookWindow = New ShortcutKeyForm
			Me.HookWindow.Visible = False
			Me.HookWindow.Icon = ResourceAccessor.Normal
			Me.HookWindow.ToolTipHelp.SetToolTip(Me.HookWindow.ButtonNone, Me.Config.GetMessage(105))
			Me.HookWindow.ToolTipHelp.SetToolTip(Me.HookWindow.ButtonOK, Me.Config.GetMessage(110))
			Me.HookWindow.ToolTipHelp.SetToolTip(Me.HookWindow.ButtonCancel, Me.Config.GetMessage(111))

			Me._registrationForm = New RegistrationForm
			Me._registrationForm.Icon = ResourceAccessor.Normal
			AddHandler Me._registrationForm.ButtonOK.Click, AddressOf OnSerialOkClick
			AddHandler Me._registrationForm.LinkLabelRegistURL.LinkClicked, AddressOf OpenVendorPage
			Me._registrationForm.Visible = False

			'イベント設定
			AddHandler Me.DataGridViewSettingArea.CellValueChanged, AddressOf OnSettingAreaCellValueChanged

			' The folder is listed before the environment file is checked; if the folder does not
			' exist, GetFiles throws and the Catch block closes the form.
			Dim settingsFolderFiles As String() = IO.Directory.GetFiles(IO.Path.GetDirectoryName(Me.Scale.EnvironmentFilePath))
			Dim _strFileExt As String = ""
			If IO.File.Exists(Me.Scale.EnvironmentFilePath) Then
				' A file that cannot be read only shows warning 301, and loading goes on with the
				' defaults.
				If Me.DialogHelper.cF_SettingGet(Me.Scale.EnvironmentFilePath, _DicKeyAndValue, True) Then
					Me.Config.MergeSettings(Me.Config.ImportSettings(_DicKeyAndValue), Me.LoadedSettings, False)  '保存中の設定をメモリへ配置
				Else
					Me.DialogHelper.ShowMessage(Me.Config.GetMessage(301), MessageBoxIcon.Warning)
				End If
			End If
			' The first copy follows the main file; the second, with True, follows the extra files
			' merged below.
			Call Config.CopySettingsGroups(Me.LoadedSettings, Me.EditedSettings, False)  '起動時の設定をメモリへ配置
			For Each _strPath As String In settingsFolderFiles
				' A new dictionary per file keeps entries from the previous file out of the next
				' merge.
				_DicKeyAndValue = New Dictionary(Of String, String)

				_strFileExt = IO.Path.GetExtension(_strPath)
				' The prefix match is case-sensitive, but the ".dat" extension is compared in
				' lower case, so ".DAT" also matches.
				If IO.Path.GetFileNameWithoutExtension(_strPath).StartsWith("MagPositionOfWindowEnv_") AndAlso _strFileExt.ToLower.Equals(".dat") Then
					If Me.DialogHelper.cF_SettingGet(_strPath, _DicKeyAndValue, True) Then
						Me.Config.MergeSettings(Me.Config.ImportSettings(_DicKeyAndValue), Me.LoadedSettings, True)  '保存中の設定をメモリへ配置
					End If
				End If
			Next

			Call Me.Config.CopySettingsGroups(Me.LoadedSettings, Me.EditedSettings, True)

			'二重起動の判定
			If Not Me.LoadedSettings.IsMultiProcess AndAlso Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
				' Runs only when multi-process is off and another process with the same name
				' exists; End then stops the whole application.
				Me.DialogHelper.ShowMessage("二重起動できません。", MessageBoxIcon.Error)
				Me.Close()
				End
			End If

			' The auto-wait setting decides whether the tool starts waiting and which icon the
			' floating button shows.
			If Me.LoadedSettings.IsAutoWait Then
				Me.Scale.IsWaiting = True
				Me._magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Wait.ToBitmap
			ElseIf Not Me.LoadedSettings.IsAutoWait Then
				Me.Scale.IsWaiting = False
				Me._magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Normal.ToBitmap
			End If

			Call Me.Config.RaiseExit()
			Me.cF_GroupSet(Me.LoadedSettings, False)
			' Hotkeys are registered at startup only when waiting was switched on by the auto-wait
			' setting.
			If Me.Scale.IsWaiting Then Me.RegisterActiveGroupHotkeys()
			Call Me.Config.RaiseBoundsSet()

			'タブインデックスを手動設定
			Me.CheckBoxStartup.TabIndex = 1
			' Tab order is set in code after load, running down the main form from the check boxes
			' to the exit button.
			Me.CheckBoxAutoWait.TabIndex = 2
			Me.CheckBoxStatusRelease.TabIndex = 3
			Me.CheckBoxMultiProc.TabIndex = 4
			Me.ComboBoxSettingsGroup.TabIndex = 5
			Me.ButtonAddSettingsGroup.TabIndex = 6
			Me.ButtonDelSettingsGroup.TabIndex = 7
			Me.DataGridViewSettingArea.TabIndex = 8
			Me.ButtonNew.TabIndex = 9
			Me.ButtonOK.TabIndex = 10
			Me.ButtonCancel.TabIndex = 11
			Me.LabelSerialID.TabIndex = 12
			Me.ButtonRegist.TabIndex = 13
			Me.ButtonExit.TabIndex = 14

			' The registration form has its own tab order starting again at 1.
			Me._registrationForm.TextBoxSerial.TabIndex = 1
			Me._registrationForm.ButtonOK.TabIndex = 2
			Me._registrationForm.ButtonCancel.TabIndex = 3
			Me._registrationForm.LinkLabelRegistURL.TabIndex = 4

		Catch ex As Exception
			' Any failure during load is shown, and then the handlers are released and the form
			' closed.
			Me.DialogHelper.ShowMessage(ex.Message, MessageBoxIcon.Error)
			Call Me.ReleaseHandlersAndClose(sender, e)
		Finally
			Me._isInitialized = False
		End Try

	End Sub

	''' <summary>
	''' The button state comes from Control.MouseButtons rather than the event data, and any
	''' exception in this handler is ignored.
	''' </summary>
	Private Sub OnRunButtonMouseDown(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			If Control.MouseButtons = MouseButtons.Left Then
				' A left press records the button and the floating window's current location
				' before the drag moves it.
				Me.Scale.PressedButton = Control.MouseButtons
				Me.Scale.ButtonPosition.X = Me._magnetWindow.Location.X
				Me.Scale.ButtonPosition.Y = Me._magnetWindow.Location.Y
			ElseIf Control.MouseButtons = MouseButtons.Right Then
				' A right press first releases the hook for each stored key code; with no key
				' codes, nothing is released.
				For i As Integer = 0 To Me.Scale.KeyCodes.Length - 1
					Me.DialogHelper.ReleaseHook(Me.Scale.KeyCodes(i))
				Next
				Me._magnetWindow.ButtonRun.BackgroundImage = ResourceAccessor.Normal.ToBitmap
				Call ScaleControlSizes(Nothing, Nothing)
				Call LayoutControls(Nothing, Nothing)
				Me.MinimumSize = New Size(CInt(Me.Scale.WindowSize.Width * Me.Scale.ScaleFactor), CInt(Me.Scale.WindowSize.Height * Me.Scale.ScaleFactor))
				' Both copy calls run so that edits not saved earlier are replaced by
				' LoadedSettings before the grid is refilled.
				Me.Config.CopySettingsGroups(Me.LoadedSettings, Me.EditedSettings, False)
				Me.Config.CopySettingsGroups(Me.LoadedSettings, Me.EditedSettings, True)
				Me.DataGridViewSettingArea.Rows.Clear()
				Me.cF_SettingListShow(Me.LoadedSettings)
				Me.Scale.IsSettingsShown = True
				Me.TopMost = True
				MyBase.Show()
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub OnRunButtonMouseMove(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			If Control.MouseButtons = MouseButtons.Left Then
				' Centers the floating window on the cursor: width 49 gives CInt(24.5) = 24 under
				' banker's rounding, so a cursor X of 500 puts Location.X at 476.
				Me._magnetWindow.Location = New Point(Control.MousePosition.X - CInt(Me._magnetWindow.Width / 2), Control.MousePosition.Y - CInt(Me._magnetWindow.Height / 2))
			End If
		Catch ex As Exception
		End Try
	End Sub

#End Region

End Class
