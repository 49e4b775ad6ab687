' Handles clicks, sorting and name edits in the area-settings grid, keeping the grid's cells and
' the parallel arrays of the selected group in EditedSettings.Groups in step. Clicks on the
' location or size column open the shared LocationDialog, set up for one mode. Clicks on the
' shortcut-key column open HookWindow, and clicks on the process-name column start a timer-driven
' pick. A click on a "削除" cell removes the row and the same index from seven arrays. After a sort,
' the arrays are rebuilt by parsing each row's displayed text back, and Scale.IsEdited is raised
' whenever data changes.
Partial Public Class SettingsForm
    Inherits Form

    ''' <summary>
    ''' グリッドビューのセル クリックイベント
    ''' </summary>
    Private Sub OnSettingGridCellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewSettingArea.CellContentClick
        ' Short alias for the grid; the code below still reaches the same grid through
        ' DataGridViewSettingArea in some places.
        Dim dgv As DataGridView = Me.DataGridViewSettingArea

        '対象グループのインデックスを取得
        Dim groupIndex As Integer = GetSelectedGroupIndex(EditedSettings)

        ' Column-header clicks give RowIndex -1 and row-header clicks give ColumnIndex -1; both
        ' are excluded, so the indexes can be used directly on the grid and on the group's arrays.
        If e.RowIndex >= 0 Then
            If e.ColumnIndex >= 0 Then

                '位置設定
                If dgv.Columns(e.ColumnIndex).Name = "colLocation" Then

                    ' Location mode uses a fixed-border tool window, takes its help texts from
                    ' messages 107 and 1, and enables only the random-location button.
                    LocationDialog.FormBorderStyle = FormBorderStyle.FixedToolWindow
                    LocationDialog.ToolTipHelp.SetToolTip(LocationDialog.ButtonNone, Config.GetMessage(107))
                    LocationDialog.LabelDetailHelp.Text = Config.GetMessage(1)

                    LocationDialog.Mode = AreaSetForm.ModeLocation
                    LocationDialog.LabelSetting.Text = AreaSetForm.LocationSettingTitle
                    LocationDialog.ButtonRndLocation.Enabled = True
                    LocationDialog.ButtonRndSize.Enabled = False
                    ' Called with 1 here; the size branch passes 2 for the same step.
                    GridView_Location_Selected(1, e)

                    ' The location boxes are made editable and focusable, while the size boxes
                    ' below are locked, so only X and Y can be changed in this mode.
                    LocationDialog.TextBoxLocationX.ReadOnly = False
                    LocationDialog.TextBoxLocationY.ReadOnly = False
                    LocationDialog.TextBoxLocationX.TabStop = True
                    LocationDialog.TextBoxLocationY.TabStop = True

                    LocationDialog.TextBoxSizeWidth.ReadOnly = True
                    LocationDialog.TextBoxSizeHeight.ReadOnly = True
                    LocationDialog.TextBoxSizeWidth.TabStop = False
                    LocationDialog.TextBoxSizeHeight.TabStop = False

                    ' The X and Y boxes start from the dialog's own current screen position, read
                    ' after the call above, not from the stored array values.
                    LocationDialog.TextBoxLocationX.Text = CStr(LocationDialog.Location.X)
                    LocationDialog.TextBoxLocationY.Text = CStr(LocationDialog.Location.Y)

                    LocationDialog.TextBoxLocationX.Enabled = True
                    LocationDialog.TextBoxLocationY.Enabled = True
                    LocationDialog.TextBoxSizeWidth.Enabled = False
                    LocationDialog.TextBoxSizeHeight.Enabled = False

                    LocationDialog.TextBoxLocationX.ShortcutsEnabled = True
                    LocationDialog.TextBoxLocationY.ShortcutsEnabled = True
                    LocationDialog.TextBoxSizeWidth.ShortcutsEnabled = False
                    LocationDialog.TextBoxSizeHeight.ShortcutsEnabled = False

                    ' Raised before every ShowDialog; ShowDialog is modal, so the rest of the
                    ' handler runs only after the dialog closes.
                    LocationDialog._pendingInitialResize = True
                    Dim myReturn As DialogResult = LocationDialog.ShowDialog(Me)

                    ' OK stores the dialog's LocationX and LocationY, and No resets both to the
                    ' 99999 sentinel meaning "no position". Any other result, such as Cancel,
                    ' leaves the arrays and the flag untouched.
                    If myReturn = Windows.Forms.DialogResult.OK Then
                        '値を格納
                        EditedSettings.Groups(groupIndex).PositionsX(e.RowIndex) = LocationDialog.LocationX
                        EditedSettings.Groups(groupIndex).PositionsY(e.RowIndex) = LocationDialog.LocationY
                        ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                        Scale.IsEdited = True

                    ElseIf myReturn = Windows.Forms.DialogResult.No Then
                        '値を初期化
                        EditedSettings.Groups(groupIndex).PositionsX(e.RowIndex) = 99999
                        EditedSettings.Groups(groupIndex).PositionsY(e.RowIndex) = 99999
                        ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                        Scale.IsEdited = True
                    End If

                    ' The cell is rebuilt from the arrays for every result. Only when both values
                    ' are 99999 does it show " - "; otherwise it shows "X, Y" with Y padded to
                    ' four characters, so 120 and 35 become "120,   35". OnSettingAreaSorted
                    ' parses this format back.
                    If EditedSettings.Groups(groupIndex).PositionsX(e.RowIndex) = 99999 _
                    And EditedSettings.Groups(groupIndex).PositionsY(e.RowIndex) = 99999 Then
                        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = " - "
                    Else
                        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = CStr(EditedSettings.Groups(groupIndex).PositionsX(e.RowIndex)) _
                                                                        & ", " _
                                                                        & EditedSettings.Groups(groupIndex).PositionsY(e.RowIndex).ToString.PadLeft(4, " "c)
                    End If
                    ' The same LocationDialog instance serves both the location and size columns
                    ' and is reused on the next click.
                    LocationDialog.Visible = False

                ElseIf dgv.Columns(e.ColumnIndex).Name = "colSize" Then
                    'ウィンドウ設定：幅と高さ
                    'サイズ設定書式を表示
                    LocationDialog.FormBorderStyle = FormBorderStyle.SizableToolWindow
                    ' Size mode uses a sizable tool window, takes its help texts from messages 108
                    ' and 2, and enables only the random-size button; it mirrors the location
                    ' branch with the roles of the two box pairs swapped.
                    LocationDialog.ToolTipHelp.SetToolTip(LocationDialog.ButtonNone, Config.GetMessage(108))
                    LocationDialog.LabelDetailHelp.Text = Config.GetMessage(2)

                    LocationDialog.Mode = AreaSetForm.ModeSize
                    LocationDialog.LabelSetting.Text = AreaSetForm.SizeSettingTitle
                    LocationDialog.ButtonRndLocation.Enabled = False
                    LocationDialog.ButtonRndSize.Enabled = True

                    GridView_Location_Selected(2, e)

                    ' The location boxes are locked and the size boxes are editable, so only width
                    ' and height can be changed here.
                    LocationDialog.TextBoxLocationX.ReadOnly = True
                    LocationDialog.TextBoxLocationY.ReadOnly = True
                    LocationDialog.TextBoxLocationX.TabStop = False
                    LocationDialog.TextBoxLocationY.TabStop = False

                    LocationDialog.TextBoxSizeWidth.ReadOnly = False
                    LocationDialog.TextBoxSizeHeight.ReadOnly = False
                    LocationDialog.TextBoxSizeWidth.TabStop = True
                    LocationDialog.TextBoxSizeHeight.TabStop = True

                    LocationDialog.TextBoxLocationX.Enabled = False
                    LocationDialog.TextBoxLocationY.Enabled = False
                    LocationDialog.TextBoxSizeWidth.Enabled = True
                    LocationDialog.TextBoxSizeHeight.Enabled = True

                    LocationDialog.TextBoxLocationX.ShortcutsEnabled = False
                    LocationDialog.TextBoxLocationY.ShortcutsEnabled = False
                    LocationDialog.TextBoxSizeWidth.ShortcutsEnabled = True
                    LocationDialog.TextBoxSizeHeight.ShortcutsEnabled = True

                    LocationDialog._pendingInitialResize = True
                    Dim myReturn As DialogResult = LocationDialog.ShowDialog(Me)

                    ' OK stores ResultWidth and ResultHeight, and No resets both to 0, the size
                    ' sentinel meaning "no size"; other results keep the old values.
                    If myReturn = Windows.Forms.DialogResult.OK Then
                        '値を格納
                        EditedSettings.Groups(groupIndex).SizesX(e.RowIndex) = LocationDialog.ResultWidth
                        EditedSettings.Groups(groupIndex).SizesY(e.RowIndex) = LocationDialog.ResultHeight
                        ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                        Scale.IsEdited = True

                    ElseIf myReturn = Windows.Forms.DialogResult.No Then
                        '値を初期化
                        EditedSettings.Groups(groupIndex).SizesX(e.RowIndex) = 0
                        EditedSettings.Groups(groupIndex).SizesY(e.RowIndex) = 0
                        ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                        Scale.IsEdited = True
                    End If
                    ' Both values 0 display " - "; otherwise the cell uses the same padded format,
                    ' for example 800 and 600 give "800,  600".
                    If EditedSettings.Groups(groupIndex).SizesX(e.RowIndex) = 0 And EditedSettings.Groups(groupIndex).SizesY(e.RowIndex) = 0 Then
                        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = " - "
                    Else
                        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = CStr(EditedSettings.Groups(groupIndex).SizesX(e.RowIndex)) _
                                                                        & ", " _
                                                                        & EditedSettings.Groups(groupIndex).SizesY(e.RowIndex).ToString.PadLeft(4, " "c)
                    End If
                    LocationDialog.Visible = False

                ElseIf dgv.Columns(e.ColumnIndex).Name = "colShortCutKey" Then
                    'ショートカットキー
                    '設定ショートカットキー入力ウィンドウ呼び出し
                    HookWindow.ShortCutKey = EditedSettings.Groups(groupIndex).ShortCutKeys(e.RowIndex)
                    ' HookWindow is first given the row's current key; its font and minimum size
                    ' are scaled by ScaleFactor, so a factor of 1.5 gives a minimum of 570 x 420.
                    HookWindow.TextBoxShortCutKey.Font = New Font("ＭＳ ゴシック", 12.0F * Scale.ScaleFactor)
                    HookWindow.MinimumSize = New Size(CInt(380.0F * Scale.ScaleFactor), CInt(280.0F * Scale.ScaleFactor))
                    Dim myReturn As DialogResult = HookWindow.ShowDialog(Me)

                    ' OK stores the captured key, and No clears it to an empty string; other
                    ' results keep the previous key.
                    If myReturn = Windows.Forms.DialogResult.OK Then
                        'OK
                        EditedSettings.Groups(groupIndex).ShortCutKeys(e.RowIndex) = HookWindow.ShortCutKey
                        ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                        Scale.IsEdited = True

                    ElseIf myReturn = Windows.Forms.DialogResult.No Then
                        EditedSettings.Groups(groupIndex).ShortCutKeys(e.RowIndex) = ""
                        ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                        Scale.IsEdited = True
                    End If

                    ' An empty key is displayed as "なし" with an auto-hiding tooltip from message
                    ' 204; the sort handler turns "なし" back into an empty string.
                    If EditedSettings.Groups(groupIndex).ShortCutKeys(e.RowIndex) = "" Then
                        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "なし"
                        ShowToolTipAutoHide(Config.GetMessage(204))
                    Else
                        dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = EditedSettings.Groups(groupIndex).ShortCutKeys(e.RowIndex)
                    End If

                ElseIf dgv.Columns(e.ColumnIndex).Name = "colProcessName" Then
                    'プロセス名をクリック

                    '[プロセス名]ボタン押下処理
                    Me.DataGridViewSettingArea.Enabled = False '同じセルをダブルクリックされないようグリッドビューをロック
                    Scale.IsProcessPicked = False        'プロセス名取得完了フラグOFF
                    ' ProcessPickRow receives the clicked row index. The process name at
                    ' that row is cleared and its column 4 cell shows ActiveStatusText
                    ' before the timer starts, so the row holds an empty name until a new
                    ' one is stored.
                    Scale.ProcessPickRow = e.RowIndex
                    EditedSettings.Groups(groupIndex).ProcessNames(Scale.ProcessPickRow) = ""
                    DataGridViewSettingArea.Rows(Scale.ProcessPickRow).Cells(4).Value = ActiveStatusText
                    ' The grid and the whole form stay disabled after this handler returns, and
                    ' nothing in this handler re-enables them.
                    Me.Enabled = False '他操作ロック
                    ' The pick continues in the TimerClickProcess handler, using ProcessPickRow
                    ' and IsProcessPicked as shared state.
                    TimerClickProcess.Start()

                End If

                'クリックされたデータが[削除]の場合の処理
                If e.RowIndex >= 0 AndAlso e.RowIndex < dgv.Rows.Count Then
                    ' This check runs after whichever branch above ran, on the clicked cell's
                    ' current value, so any cell showing "削除" triggers deletion. The range check
                    ' guards against a row index that no longer exists.
                    If dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "削除" Then
                        ' The confirmation text includes the setting name from column 0; only Yes
                        ' deletes anything.
                        If DialogHelper.MessageCommonDialogOK("この設定を削除します。" & Environment.NewLine &
                                                 "設定名「" & dgv.Rows(e.RowIndex).Cells(0).Value & "」", MessageBoxIcon.Question, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            '削除された行で、モデルからも削除する
                            dgv.Rows.RemoveAt(e.RowIndex)
                            ' The current cell and selection are cleared after removal, so the
                            ' highlight does not move onto the row that shifted into this index.
                            dgv.CurrentCell = Nothing       'クリック（ダブルクリック）されたセルの選択を解除
                            dgv.ClearSelection()
                            ' The same index is removed from all seven parallel arrays so that
                            ' each later row still lines up with its grid row; skipping one array
                            ' would give the following rows another row's values.
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).AreaNames)
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).ShortCutKeys)
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).SizesX)
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).SizesY)
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).PositionsX)
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).PositionsY)
                            DialogHelper.RemoveArrayElement(e.RowIndex, EditedSettings.Groups(groupIndex).ProcessNames)

                            ' データ変更フラグON メモリーとGridView（直接変更したデータ）を同期化
                            Scale.IsEdited = True
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' GridViewのデータがソートされた場合の処理（ソート後のRowIndexはソート前のRowIndexになっている。そのため処理を選別したい）
    ''' </summary>
    Private Sub OnSettingAreaSorted(sender As Object, e As EventArgs) Handles DataGridViewSettingArea.Sorted
        ' Any exception, such as a cell value without a comma or a Nothing value, is swallowed and
        ' ends the rebuild, leaving rows up to that point updated and the rest unchanged.
        Try
            ' Sorting reorders rows only in the grid, so every array slot is rewritten from the
            ' text now shown at that row position.
            Dim groupIndex As Integer = GetSelectedGroupIndex(EditedSettings)
            'Gridの各Rowから設定値を取得しListへ格納
            For loopRowIndex As Integer = 0 To DataGridViewSettingArea.RowCount - 1
                'Column0：設定名
                EditedSettings.Groups(groupIndex).AreaNames(loopRowIndex) = CStr(DataGridViewSettingArea.Rows(loopRowIndex).Cells(0).Value)
                'Column1：ウィンドウ設定（横座標と縦座標）
                If DataGridViewSettingArea.Rows(loopRowIndex).Cells(1).Value.Equals(" - ") Then
                    '" - "が設定された場合は"99999"をセット XY値を除去
                    EditedSettings.Groups(groupIndex).PositionsX(loopRowIndex) = 99999   'X座標
                    ' " - " in column 1 maps back to the 99999 position sentinel used by the click
                    ' handler.
                    EditedSettings.Groups(groupIndex).PositionsY(loopRowIndex) = 99999   'Y座標
                Else        'それ以外（座標と座標が入っていた場合）
                    Dim LocationXY() As String         'カンマ分割した座標をいれる配列
                    ' Splitting "120,   35" on the comma gives "120" and "   35"; Trim removes the
                    ' padding before TryParse.
                    LocationXY = Split(CStr(DataGridViewSettingArea.Rows(loopRowIndex).Cells(1).Value), ",")
                    Dim X_return As Integer
                    ' A part that does not parse falls back to 99999, the same as an unset
                    ' position.
                    Dim validX As Boolean = Integer.TryParse(Trim(LocationXY(0)), X_return)
                    If validX = True Then
                        EditedSettings.Groups(groupIndex).PositionsX(loopRowIndex) = X_return     'X座標
                    Else
                        EditedSettings.Groups(groupIndex).PositionsX(loopRowIndex) = 99999        'X座標
                    End If

                    Dim Y_return As Integer
                    Dim validY As Boolean = Integer.TryParse(Trim(LocationXY(1)), Y_return)
                    If validY = True Then
                        EditedSettings.Groups(groupIndex).PositionsY(loopRowIndex) = Y_return     'Y座標
                    Else
                        EditedSettings.Groups(groupIndex).PositionsY(loopRowIndex) = 99999       'Y座標
                    End If
                End If

                'Column2：ウィンドウ設定（幅と高さ）
                If DataGridViewSettingArea.Rows(loopRowIndex).Cells(2).Value.Equals(" - ") Then
                    '" - "が設定された場合は"0"をセット XY値を除去
                    EditedSettings.Groups(groupIndex).SizesX(loopRowIndex) = 0                 '幅
                    ' " - " in column 2 maps back to the 0 size sentinel.
                    EditedSettings.Groups(groupIndex).SizesY(loopRowIndex) = 0                '高さ
                Else        '数字が入っていた場合
                    Dim W_H() As String         'カンマ分割した座標をいれる配列
                    ' Width and height are parsed the same way as the position; a part that does
                    ' not parse falls back to 0, the unset size.
                    W_H = Split(CStr(DataGridViewSettingArea.Rows(loopRowIndex).Cells(2).Value), ",")
                    Dim SW_return As Integer
                    Dim validSW As Boolean = Integer.TryParse(Trim(W_H(0)), SW_return)
                    If validSW = True Then
                        EditedSettings.Groups(groupIndex).SizesX(loopRowIndex) = SW_return    '幅
                    Else
                        EditedSettings.Groups(groupIndex).SizesX(loopRowIndex) = 0            '幅
                    End If
                    Dim SH_return As Integer
                    Dim validSH As Boolean = Integer.TryParse(Trim(W_H(1)), SH_return)
                    If validSH = True Then
                        EditedSettings.Groups(groupIndex).SizesY(loopRowIndex) = SH_return   '高さ
                    Else
                        EditedSettings.Groups(groupIndex).SizesY(loopRowIndex) = 0           '高さ
                    End If
                End If

                'Column3：キー割り当て
                EditedSettings.Groups(groupIndex).ShortCutKeys(loopRowIndex) = Replace(CStr(DataGridViewSettingArea.Rows(loopRowIndex).Cells(3).Value), "なし", "")

                'Column4：プロセス名
                EditedSettings.Groups(groupIndex).ProcessNames(loopRowIndex) = Replace(CStr(DataGridViewSettingArea.Rows(loopRowIndex).Cells(4).Value), DefaultGroupName, "")
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' グリッドビューのセルが編集された時の処理（列０（名称）が編集されていたら設定変更したとみなす）
    ''' </summary>
    Private Sub OnGridCellMarkChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewSettingArea.CellEndEdit
        ' Only a finished edit in column 0 (the name) marks the data as edited; the other columns
        ' are changed through the dialogs, which set the flag themselves.
        Try
            '名称が編集されていたら設定変更したとみなす
            If e.ColumnIndex = 0 Then
                '[データ変更フラグ]ON
                Scale.IsEdited = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' [詳細設定]ボタン押下
    ''' </summary>
    Private Sub OnSerialButtonClick(sender As Object, e As EventArgs) Handles ButtonRegist.Click
        ' The settings form is hidden while the registration dialog is shown modally, and the
        ' Finally block shows it again even if showing the dialog fails.
        Me.Visible = False
        Try
            ' The dialog receives the current scale factor and a scaled serial-box font before it
            ' is shown.
            _registrationForm.DpiScale = Scale.ScaleFactor
            _registrationForm.TextBoxSerial.Font = New Font("ＭＳ ゴシック", 12.0F * Scale.ScaleFactor)
            _registrationForm.ShowDialog(Me)
        Catch ex As Exception
            ' A failure while showing the dialog is reported with message 302 instead of being
            ' raised.
            DialogHelper.MessageCommonDialogOK(Config.GetMessage(302), MessageBoxIcon.Error)
        Finally
            Me.Visible = True
        End Try
        Try
            ' The controls are rescaled and then laid out again, in that order, after the dialog
            ' closes; both take Nothing arguments, and any failure is ignored.
            Call ScaleControlSizes(Nothing, Nothing)
            Call LayoutControls(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

End Class
