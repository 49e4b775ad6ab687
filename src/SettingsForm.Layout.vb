' Sizes and positions the settings form's controls and guards adding position-setting rows. On
' ResizeBegin, RefreshScaleFactor updates Scale.ScaleFactor and control sizes are multiplied by
' it. On Resize, controls are placed from those sizes, either right-aligned against the form width
' or stacked top to bottom, and the form's width and height are then written into EditedSettings.
' The layout therefore uses the sizes the scaling step last set, and the data grid takes whatever
' height remains. Both handlers swallow any exception and stop at the failing step. The New button
' handler caps the grid at 64 rows before calling AddSettingRow.
Partial Public Class SettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' [call by Handles] フォームサイズ変更開始時に倍率に合わせてコントロールのサイズを変更する。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ScaleControlSizes(sender As Object, e As EventArgs) Handles Me.ResizeBegin

        ' Any exception ends scaling at that point; controls already resized keep their new size
        ' and no message is shown.
        Try
            ' Font/AutoScaleNew変更時に呼ばれるので再度チェックする
            RefreshScaleFactor()

            ' Holds the pre-scaling size of labels and check boxes, which are scaled from their
            ' current size rather than from MinimumSize.
            Dim tmpSize As Size

            ' フォントサイズ拡縮phase-0
            ButtonExit.Size =
                New Size(
                    CInt(ButtonExit.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonExit.MinimumSize.Height * Scale.ScaleFactor))
            ' Buttons are sized from MinimumSize, so repeated calls with the same factor give the
            ' same result; a minimum of 80x30 at factor 1.25 gives 100x37.5, which CInt rounds to
            ' 100x38 (half rounds to even).
            ButtonRegist.Size =
                New Size(
                    CInt(ButtonRegist.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonRegist.MinimumSize.Height * Scale.ScaleFactor))

            ' Because the current size is the input, each call multiplies again: at factor 1.25 a
            ' label 100 pixels wide becomes 125, then 156 on the next call.
            tmpSize = LabelSetting.Size
            LabelSetting.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))
            tmpSize = LabelStartOption.Size
            LabelStartOption.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))
            tmpSize = CheckBoxStartup.Size
            CheckBoxStartup.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))
            tmpSize = CheckBoxAutoWait.Size
            CheckBoxAutoWait.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))
            tmpSize = CheckBoxStatusRelease.Size
            CheckBoxStatusRelease.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))
            tmpSize = CheckBoxMultiProc.Size
            CheckBoxMultiProc.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))

            tmpSize = LabelPositionSettingList.Size
            LabelPositionSettingList.Size =
                New Point(
                    CInt(tmpSize.Width * Scale.ScaleFactor),
                    CInt(tmpSize.Height * Scale.ScaleFactor))

            ' The combo box also starts from MinimumSize here, but LayoutControls overrides its
            ' width when groups exist.
            ComboBoxSettingsGroup.Size =
                New Point(
                    CInt(ComboBoxSettingsGroup.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ComboBoxSettingsGroup.MinimumSize.Height * Scale.ScaleFactor))
            ButtonAddSettingsGroup.Size =
                New Size(
                    CInt(ButtonAddSettingsGroup.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonAddSettingsGroup.MinimumSize.Height * Scale.ScaleFactor))
            ButtonDelSettingsGroup.Size =
                New Size(
                    CInt(ButtonDelSettingsGroup.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonDelSettingsGroup.MinimumSize.Height * Scale.ScaleFactor))
            ButtonNew.Size =
                New Size(
                    CInt(ButtonNew.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonNew.MinimumSize.Height * Scale.ScaleFactor))

            ' OK and Cancel are scaled like the other buttons; LayoutControls right-aligns them
            ' using these widths.
            ButtonOK.Size =
                New Size(
                    CInt(ButtonOK.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonOK.MinimumSize.Height * Scale.ScaleFactor))
            ButtonCancel.Size =
                New Size(
                    CInt(ButtonCancel.MinimumSize.Width * Scale.ScaleFactor),
                    CInt(ButtonCancel.MinimumSize.Height * Scale.ScaleFactor))
        Catch ex As Exception
            ' ここに来る時は大抵フォントサイズ変更時にコントロールが作成されていない
        End Try
    End Sub

    ''' <summary>
    ''' [call by Handles] 自動再配置処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LayoutControls(sender As Object, e As EventArgs) Handles Me.Resize
        ' p carries the running Y coordinate: each control is placed below the bottom of the one
        ' above it, plus a fixed gap.
        Dim p As Integer

        ' Any exception stops relocation part-way; controls already moved stay moved, and
        ' EditedSettings is not updated.
        Try
            ' 移動した後でSizeを変更する場合があると破綻するのでサイズ変更後に呼ばれる処理で再配置
            ' (Sizeの初期値が移動後のSizeと見なされてしまう) - 2015/01/11 CHANGED
            ' (Sizeの初期値が原因ではなく、Resize系のイベントが呼ばれる条件が両者で異なるが原因) - 2015/01/12 CHANGED

            ButtonRegist.Location = New Point(Me.Size.Width - ButtonExit.Width - ButtonGap - ButtonRegist.Width - RightMargin, ButtonRegist.Location.Y)
            ' Exit sits RightMargin from the form's right edge; for example, form width 600,
            ' button width 80 and margin 20 give X 500. Regist, placed on the line before, sits
            ' ButtonGap to its left.
            ButtonExit.Location = New Point(Me.Size.Width - ButtonExit.Width - RightMargin, ButtonExit.Location.Y)
            ' The panel is right-aligned like Exit and placed 20 pixels below Exit's bottom.
            PanelSerialID.Location = New Point(Me.Size.Width - PanelSerialID.Width - RightMargin, ButtonExit.Location.Y + ButtonExit.Size.Height + 20)

            ' Gaps shrink down the column: 18 below the title label, 12 below the start-option
            ' label, then 6 between check boxes, which are indented by CheckBoxIndent.
            p = LabelSetting.Location.Y + LabelSetting.Size.Height + 18
            LabelStartOption.Location = New Point(18, p)

            p = LabelStartOption.Location.Y + LabelStartOption.Size.Height + 12
            CheckBoxStartup.Location = New Point(CheckBoxIndent, p)

            p = CheckBoxStartup.Location.Y + CheckBoxStartup.Size.Height + 6
            CheckBoxAutoWait.Location = New Point(CheckBoxIndent, p)

            p = CheckBoxAutoWait.Location.Y + CheckBoxAutoWait.Size.Height + 6
            CheckBoxStatusRelease.Location = New Point(CheckBoxIndent, p)

            p = CheckBoxStatusRelease.Location.Y + CheckBoxStatusRelease.Size.Height + 6
            CheckBoxMultiProc.Location = New Point(CheckBoxIndent, p)

            ' The list label is positioned from CheckBoxStatusRelease's top, offset by
            ' RegisteredOptionsHeight plus 6, so that height decides how far down the label goes.
            p = CheckBoxStatusRelease.Location.Y
            LabelPositionSettingList.Location = New Point(18, p + Scale.RegisteredOptionsHeight + 6)

            ' グループが存在する場合
            If Scale.RegisteredOptionsHeight > 0 Then
                ' With groups, the combo box and its add and delete buttons form a row between the
                ' label and the grid.
                p = LabelPositionSettingList.Location.Y + LabelPositionSettingList.Size.Height + 6

                ComboBoxSettingsGroup.Location = New Point(18, p)
                ' The combo box width is the form width minus GridRightMargin, both button widths
                ' and CheckBoxIndent; its height is kept.
                ComboBoxSettingsGroup.Size = New Size(Me.Size.Width - GridRightMargin - ButtonAddSettingsGroup.Width - ButtonDelSettingsGroup.Width - CheckBoxIndent, ComboBoxSettingsGroup.Height)

                ' Centres the buttons vertically on the combo box: combo Y 200 and height 24 with
                ' button height 30 give 200 - 3 = 197. The Double result is rounded into the
                ' Integer p.
                p = ComboBoxSettingsGroup.Location.Y - (ButtonAddSettingsGroup.Height - ComboBoxSettingsGroup.Height) / 2
                ButtonAddSettingsGroup.Location = New Point(ComboBoxSettingsGroup.Location.X + ComboBoxSettingsGroup.Width + ButtonGap, p)
                ' The delete button follows the add button with a fixed 22-pixel offset rather
                ' than ButtonGap.
                ButtonDelSettingsGroup.Location = New Point(ComboBoxSettingsGroup.Location.X + ComboBoxSettingsGroup.Width + ButtonAddSettingsGroup.Width + 22, p)

                p = ButtonAddSettingsGroup.Location.Y + ButtonAddSettingsGroup.Height + 6
                DataGridViewSettingArea.Location = New Point(18, p)
                ' The grid takes the remaining height after reserving two ButtonNew heights plus
                ' 54 pixels below it for the bottom button row.
                DataGridViewSettingArea.Size = New Size(Me.Size.Width - GridRightMargin, Me.Size.Height - DataGridViewSettingArea.Location.Y - ButtonNew.Size.Height * 2 - 54)
            Else
                ' Without groups, the grid sits directly under the list label.
                p = LabelPositionSettingList.Location.Y + LabelPositionSettingList.Size.Height + 6
                DataGridViewSettingArea.Location = New Point(18, p)
                DataGridViewSettingArea.Size = New Size(Me.Size.Width - GridRightMargin, Me.Size.Height - DataGridViewSettingArea.Location.Y - ButtonNew.Size.Height * 2 - 54)
            End If

            ' The bottom buttons share one row 12 pixels below the grid; New keeps its X, while OK
            ' and Cancel are right-aligned like Regist and Exit.
            p = DataGridViewSettingArea.Location.Y + DataGridViewSettingArea.Size.Height + 12
            ButtonNew.Location = New Point(ButtonNew.Location.X, p)
            ButtonOK.Location = New Point(Me.Size.Width - ButtonCancel.Width - ButtonGap - ButtonOK.Width - RightMargin, p)
            ButtonCancel.Location = New Point(Me.Size.Width - ButtonCancel.Width - RightMargin, p)

            ' Stores the current outer form size in EditedSettings after each layout that
            ' completes.
            EditedSettings.FormWidth = Me.Width
            EditedSettings.FormHeight = Me.Height

        Catch ex As Exception
            ' ここに来る時は大抵イベントにコントロールが対応できていない
        End Try

    End Sub

    ''' <summary>
    ''' [call by Handles] 位置設定追加ボタン押下イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnNewClick(sender As Object, e As EventArgs) Handles ButtonNew.Click
        ' When the grid has 64 or more rows, message 305 is shown and nothing is added. When
        ' AddSettingRow returns False, message 303 is shown. Any exception is silently dropped.
        Try
            ' データグリッドビューの行数が上限以上である場合
            If DataGridViewSettingArea.Rows.Count >= 64 Then
                ' 上限に達しているので、追加できない旨のダイアログを表示
                DialogHelper.ShowMessage(Config.GetMessage(305), MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' 位置設定追加
            If Not AddSettingRow(DataGridViewSettingArea, True) Then
                ' 追加に失敗した場合、理由を表示
                DialogHelper.ShowMessage(Config.GetMessage(303), MessageBoxIcon.Error)
                Exit Sub
            End If

        Catch ex As Exception
            ' ここに来る時は大抵グリッドに移動可能域が設定されていない
        End Try

    End Sub

End Class
