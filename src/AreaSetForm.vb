' Shows a resizable tool window that works as an on-screen frame: the user drags it, resizes it,
' steers it with the arrow keys or types into text boxes to pick a position and a size, and OK
' hands both to the owner's LocationDialog. Load scales the adjust values from the owner
' SettingsForm and calls ApplySize with the caller's ResultWidth and ResultHeight; ApplySize
' clamps the frame to 50..32640 and turns it into a form size plus WidthAdjustValue and
' HeightAdjustValue, and it draws frames below the form's minimum with PictureBoxInnerAreaSet.
' Resize and Move write the current values back into the text boxes, while the text box handlers,
' KeyDown and the rounding buttons call ApplySize and then C06_btn_pos to re-anchor the controls.
' Boolean flags stop these handlers from feeding each other: ChangeSizeNow until Load ends,
' ChangeSizeNowCorrectionSizeErrCheck while the code itself resizes the form, and one flag per
' size text box while the code writes its text.
Option Explicit On
Imports System.Security.Permissions

Public Class AreaSetForm
    Inherits System.Windows.Forms.Form

#Region "定数"
    ''' <summary>位置設定の見出し</summary>
    Friend Const LocationSettingTitle As String = "位置設定"

    ''' <summary>サイズ設定の見出し</summary>
    Friend Const SizeSettingTitle As String = "サイズ設定"

    ''' <summary>コントロール間の横方向の間隔</summary>
    Friend Const HorizontalGap As Integer = 27

    ''' <summary>高さ方向の基本補正値</summary>
    Friend Const BasePaddingY As Integer = 7

    ''' <summary>初期値</summary>
    Friend Const InitialValue As Integer = 0

    ''' <summary>ウィンドウの作業領域の幅の最小値</summary>
    Friend Const MinimumWidth As Integer = 400

    ''' <summary>ウィンドウの作業領域の高さの最小値</summary>
    Friend Const MinimumHeight As Integer = 250

    ''' <summary>ウィンドウの作業領域の幅の最大値</summary>
    Friend Const MaximumWidthLimit As Integer = 32640

    ''' <summary>ウィンドウの作業領域の高さの最大値</summary>
    Friend Const MaximumHeightLimit As Integer = 32640

    ''' <summary>設定サイズの最小値</summary>
    Friend Const MinimumSizeClamp As Integer = 50

    ''' <summary>設定位置の最小値</summary>
    Friend Const MinimumLocationClamp As Integer = 50

    ''' <summary>幅方向の基本補正値</summary>
    Friend Const BasePaddingX As Integer = 14

    ''' <summary>縦方向のマージン</summary>
    Friend Const LayoutMarginY As Integer = 7

    ''' <summary>丸めの単位</summary>
    Friend Const StepSize As Integer = 1

    ''' <summary>ツールウィンドウの枠の補正値</summary>
    Friend Const ToolWindowOffset As Integer = 8

    ''' <summary>制限なしを表す値</summary>
    Friend Const UnlimitedValue As Integer = 99999

    ''' <summary>設定対象なし</summary>
    Friend Const ModeNone As Integer = 0

    ''' <summary>設定対象：位置</summary>
    Friend Const ModeLocation As Integer = 1

    ''' <summary>設定対象：サイズ</summary>
    Friend Const ModeSize As Integer = 2
#End Region '定数

#Region "定数(隠蔽)"
    ''' <summary>無効ボタンの初期X座標</summary>
    Private Const ButtonNoneLeft As Integer = 99

    ''' <summary>決定ボタンの初期X座標</summary>
    Private Const ButtonOKLeft As Integer = 194

    ''' <summary>取消ボタンの初期X座標</summary>
    Private Const ButtonCancelLeft As Integer = 287

    ''' <summary>ツールウィンドウの拡張スタイル</summary>
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
#End Region '定数(隠蔽)

#Region "変数"
#Region "変数(公開)"
    ''' <summary>
    ''' Position fields. Load copies them into the start-position fields, and OK writes the form's
    ''' outer top-left corner into the LocationDialog's copies.
    ''' </summary>
    Friend LocationX As Integer = 0 '設定枠の左上のX座標
    Friend LocationY As Integer = 0 '設定枠の左上のY座標
    ''' <summary>
    ''' Frame size fields. Load passes them to ApplySize as the starting frame, so the caller sets
    ''' them before showing the form; OK writes sizeWidthRnd and sizeHeightRnd into the
    ''' LocationDialog's copies.
    ''' </summary>
    Friend ResultWidth As Integer = 0 '設定枠の幅
    Friend ResultHeight As Integer = 0 '設定枠の高さ
#End Region '変数(公開)

#Region "変数(非公開)"
    ''' <summary>
    ''' Only assigned in Load from LocationX and LocationY; nothing else in the class reads them.
    ''' </summary>
    Private locationXInnerAreaSet As Integer = 0 '開始時のX座標
    Private locationYInnerAreaSet As Integer = 0 '開始時のY座標
    ''' <summary>
    ''' Frame size without the adjust values, which is what the text boxes show and OK returns.
    ''' ApplySize clamps it to 50..32640, and Resize sets it to Size minus the adjust values.
    ''' </summary>
    Private sizeWidthRnd As Integer = 0 '現在の幅
    Private sizeHeightRnd As Integer = 0 '現在の高さ
    ''' <summary>
    ''' Read by Shown, VisibleChanged and ProcessDialogKey to choose focus and key handling.
    ''' C16_FormKeyDown reads the owner's LocationDialog.Mode instead.
    ''' </summary>
    Friend Mode As Integer = ModeNone '設定対象 No:0 Location:1 Size:2
    ''' <summary>
    ''' When True, Shown or VisibleChanged, whichever runs first, nudges the width once and then
    ''' clears this flag.
    ''' </summary>
    Friend _pendingInitialResize As Boolean = True '初回表示時の補正処理用フラグ
    ''' <summary>
    ''' Gap between the form's outer size and the frame size. ApplySize adds these values, Resize
    ''' subtracts them, and ApplyScale recomputes them for the display scale.
    ''' </summary>
    Private WidthAdjustValue As Integer = BasePaddingX '幅の補正値
    Private HeightAdjustValue As Integer = BasePaddingY '高さの補正値
    ''' <summary>
    ''' True from construction until Load finishes. While it is set, Resize and both size
    ''' TextChanged handlers do nothing, so early layout events cannot overwrite the size fields.
    ''' </summary>
    Private ChangeSizeNow As Boolean = True 'サイズ変更中フラグ
    ''' <summary>
    ''' Set while ApplySize or the width nudge changes Size, so that Resize does not read the form
    ''' size back into sizeWidthRnd and sizeHeightRnd mid-change.
    ''' </summary>
    Private ChangeSizeNowCorrectionSizeErrCheck As Boolean = False 'サイズ補正処理によるサイズ変更中フラグ
    ''' <summary>
    ''' Set around code that writes a size text box, so that its TextChanged handler does not call
    ''' ApplySize again with the value just written.
    ''' </summary>
    Private changeWidthNowTextBoxSizeXTextChanged As Boolean = False '幅TextBoxの変更処理中フラグ
    Private changeHeightNowTextBoxSizeYTextChanged As Boolean = False '高さTextBoxの変更処理中フラグ
    ''' <summary>
    ''' Set in Load by casting Owner. Every scale factor, message, rounding helper and result target
    ''' is reached through it.
    ''' </summary>
    Private ownerForm As SettingsForm
#End Region '変数(非公開)
#End Region '変数

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' On frameworks without the DpiChanged event nothing is attached, and the scale is then
        ' applied only once, in Load.
        AttachDpiChanged()

    End Sub

    ''' <summary>
    ''' Attaches C00_FormDpiChanged where the framework has the DpiChanged event. Mono's Windows
    ''' Forms has none, and a Handles clause on it would make the form uncreatable there.
    ''' </summary>
    Private Sub AttachDpiChanged()
        ' GetEvent returns Nothing when the running Form type has no public event of that name,
        ' which is the case the If below guards.
        Dim dpiChangedEvent As System.Reflection.EventInfo = GetType(Form).GetEvent("DpiChanged")
        If dpiChangedEvent IsNot Nothing Then
            ' The delegate is built for the event's own handler type from C00_FormDpiChanged's
            ' method. Its (Object, EventArgs) parameters accept the more specific DpiChanged
            ' arguments.
            dpiChangedEvent.AddEventHandler(Me, [Delegate].CreateDelegate(dpiChangedEvent.EventHandlerType, Me, New EventHandler(AddressOf C00_FormDpiChanged).Method))
        End If
    End Sub
#End Region 'コンストラクタ

#Region "イベント"

    ''' <summary>
    ''' ロード時の処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C00_Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The owner must be a SettingsForm. With no owner or another type, the first use of
        ' ownerForm throws and the rest of Load is skipped. ChangeSizeNow then stays True, so
        ' Resize and the size TextChanged handlers keep ignoring changes.
        Try

            'オーナーフォーム取得
            ownerForm = CType(Owner, SettingsForm)

            '表示倍率による補正値の設定
            Call ApplyScale(ownerForm.Scale.ScaleFactor)

            ' This scaled minimum is replaced by the fixed minimum below. Only C06_btn_pos runs in
            ' between, placing the controls against the form's size at that moment.
            Me.MinimumSize = New Size(CInt(BasePaddingX * ownerForm.Scale.ScaleFactor + WidthAdjustValue), CInt(BasePaddingY * ownerForm.Scale.ScaleFactor + HeightAdjustValue))

            'ボタンの位置を調整
            Call C06_btn_pos()

            '最低サイズ、最大サイズ設定
            Me.MinimumSize = New Size(MinimumWidth + WidthAdjustValue, MinimumHeight + HeightAdjustValue)
            ' The limits refer to the frame, so the adjust values are added to get outer sizes. At
            ' scale 1.0 the minimum is 414×257 and the maximum is 32654×32647.
            Me.MaximumSize = New Size(MaximumWidthLimit + WidthAdjustValue, MaximumHeightLimit + HeightAdjustValue)

            'ToolTipのプロパティ設定
            With ToolTipHelp
                .UseFading = True
                .UseAnimation = True
                'ToolTipのタイトル
                .ToolTipTitle = Application.ProductName
                'マウスポインタが上にある状態でツール ヒントが自動的に表示されるまでの時間
                .InitialDelay = 1200
                'ポインタが他のコントロールに移ったときにツール ヒントが再表示されるまでの時間
                .ReshowDelay = 700
                'マウスポインタが上にある状態でツール ヒントが表示され続ける時間
                .AutoPopDelay = 12000
            End With

            'サイズ変更中ではないことを設定
            Me.ChangeSizeNow = False
            'サイズの補正処理中でないことを示すフラグ設定
            Me.ChangeSizeNowCorrectionSizeErrCheck = False
            '初回表示時の補正処理を行う
            Me._pendingInitialResize = True

            '開始時の位置を保持
            locationXInnerAreaSet = LocationX
            ' The flags are cleared before ApplySize so that its Resize is processed normally
            ' afterwards. The direct Resize call then fills the size text boxes from sizeWidthRnd
            ' and sizeHeightRnd.
            locationYInnerAreaSet = LocationY

            '初期枠サイズの設定
            ApplySize(ResultWidth, ResultHeight)

            'サイズの全体計算
            C00_Form_Resize(Nothing, Nothing)
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub


    ''' <summary>
    ''' Adds the tool-window extended style, which gives a small caption bar and keeps the window
    ''' off the taskbar. ApplySize subtracts SystemInformation.ToolWindowCaptionHeight to match this
    ''' frame.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp = MyBase.CreateParams
            ' The Or keeps every extended style the base class already set.
            cp.ExStyle = cp.ExStyle Or WS_EX_TOOLWINDOW

            Return cp
        End Get
    End Property


    ''' <summary>
    ''' ボタンクリックでの処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C04_ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ButtonOK.Click

        ' Position is the form's outer top-left corner, while size is the frame size without the
        ' adjust values. If ownerForm is Nothing, the exception is swallowed, DialogResult is
        ' not set and the form stays open.
        Try
            '呼び出し元に結果を返す
            With ownerForm.LocationDialog
                'サイズを反映
                .ResultWidth = Me.sizeWidthRnd
                .ResultHeight = Me.sizeHeightRnd

                '位置を反映
                .LocationX = Me.Location.X
                .LocationY = Me.Location.Y
            End With

            ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the
            ' caller.
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' ボタンクリックでの処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C10_ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ButtonCancel.Click
        '呼び出し元に結果を返して終了
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' ボタンクリックでの処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C11_ButtonNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ButtonNone.Click
        ' The confirmation text comes from the owner's Config under message 206. Yes returns No to
        ' the caller to mean "no area"; answering No returns Cancel.
        Try
            '質問メッセージを表示
            If Windows.Forms.DialogResult.Yes = _
                MessageBox.Show(ownerForm.Config.GetMessage(206), _
                                Application.ProductName, _
                                MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Exclamation) Then
                '呼び出し元に無効を返して終了
                DialogResult = Windows.Forms.DialogResult.No
            Else
                '取消として終了
                DialogResult = Windows.Forms.DialogResult.Cancel
            End If

        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' 表示後処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C02_Form_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' VisibleChanged runs before Shown on first display and clears this flag, so normally
            ' this method takes the Else branch.
            If Me._pendingInitialResize Then
                'サイズ補正処理中と設定
                Me.ChangeSizeNowCorrectionSizeErrCheck = True
                '幅を一度変えて戻し、再描画させる
                If Me.Width > MinimumWidth + WidthAdjustValue Then
                    ' The width is changed by one and back while the correction flag keeps Resize
                    ' out. The direction keeps the form from going below its minimum; at scale 1.0
                    ' a form exactly 414 wide goes to 415 and back instead of down to 413.
                    Me.Width -= 1
                    Me.Width += 1
                Else
                    Me.Width += 1
                    Me.Width -= 1
                End If
                'サイズ補正処理中でないことを示すフラグ解除
                Me.ChangeSizeNowCorrectionSizeErrCheck = False
                '初回表示時の補正処理は完了
                Me._pendingInitialResize = False
            Else

                ' Fonts are rebuilt at 12 points times the owner's scale, for example 18 points at
                ' 1.5, so the text box heights change before C06_btn_pos centres them.
                TextBoxLocationX.Font = New Font("ＭＳ ゴシック", CSng(12.0! * ownerForm.Scale.ScaleFactor))
                TextBoxLocationY.Font = New Font("ＭＳ ゴシック", CSng(12.0! * ownerForm.Scale.ScaleFactor))
                TextBoxSizeWidth.Font = New Font("ＭＳ ゴシック", CSng(12.0! * ownerForm.Scale.ScaleFactor))
                TextBoxSizeHeight.Font = New Font("ＭＳ ゴシック", CSng(12.0! * ownerForm.Scale.ScaleFactor))

                '枠サイズの設定
                ApplySize(sizeWidthRnd, sizeHeightRnd)

                'ボタンの位置を調整
                C06_btn_pos()

                ' Focus goes to the first text box of the row that belongs to the current mode;
                ' ModeNone leaves focus alone.
                If Mode = ModeLocation Then
                    'フォーカス設定
                    TextBoxLocationX.Focus()
                ElseIf Mode = ModeSize Then
                    'フォーカス設定
                    TextBoxSizeWidth.Focus()
                End If
            End If
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' DPI 変更処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C00_FormDpiChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' ApplyScale and C06_btn_pos run after the owner call and read the owner's
            ' Scale.ScaleFactor. MinimumSize, MaximumSize and the frame size are left as they were.
            ownerForm.RefreshScaleFactor()

            ApplyScale(ownerForm.Scale.ScaleFactor)

            C06_btn_pos()
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' サイズ変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C00_Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resize runs for user drags and for the direct call from Load; ApplySize and the nudge
        ' reach it with the correction flag set.
        Try
            'サイズ変更中は処理を中断
            If Me.ChangeSizeNow Then
                ' Exit Sub still runs the Finally, which clears both text box flags even on these
                ' early exits, so a handler that set those flags before calling ApplySize finds
                ' them cleared afterwards.
                Exit Sub
            End If

            'サイズ補正処理中は処理を中断
            If Me.ChangeSizeNowCorrectionSizeErrCheck Then
                Exit Sub
            End If

            '最小サイズより大きい場合は現在のサイズを設定値とする
            If Me.Size.Width > Me.MinimumSize.Width + WidthAdjustValue OrElse _
               Me.Size.Height > Me.MinimumSize.Height + HeightAdjustValue Then

                '非表示にする
                Me.PictureBoxInnerAreaSet.Visible = False

                'ボタンの位置を調整
                C06_btn_pos()

                ' MinimumSize already includes the adjust values, so this needs width above 400
                ' plus twice the adjust. At scale 1.0 a 500×300 form passes (500 > 428) and gives
                ' a 486×293 frame; if neither side passes, the stored frame is kept, which
                ' preserves a small frame drawn by PictureBoxInnerAreaSet.
                Me.sizeWidthRnd = Me.Size.Width - WidthAdjustValue
                Me.sizeHeightRnd = Me.Size.Height - HeightAdjustValue
            End If

            'TextBoxの変更処理中と設定
            Me.changeWidthNowTextBoxSizeXTextChanged = True
            ' Setting the flags stops the writes below from re-entering the TextChanged handlers
            ' and calling ApplySize again.
            Me.changeHeightNowTextBoxSizeYTextChanged = True

            '表示上の幅と高さを設定
            TextBoxSizeWidth.Text = Me.sizeWidthRnd.ToString()
            TextBoxSizeHeight.Text = Me.sizeHeightRnd.ToString()
        Catch ex As Exception
            '例外は無視する
        Finally
            'TextBoxの変更処理中フラグを解除
            Me.changeWidthNowTextBoxSizeXTextChanged = False
            Me.changeHeightNowTextBoxSizeYTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' ボタン位置変更・設定
    ''' </summary>
    Private Sub C06_btn_pos()
        ' Anchors the text boxes to the right of the rounding buttons, and anchors the OK, Cancel
        ' and None buttons to the bottom-right of the form. All gaps are scaled by the owner's
        ' ScaleFactor, so this runs again after every size or scale change.
        Try
            '位置・サイズのTextBoxの位置を設定
            TextBoxLocationX.Location = _
            New Point(ButtonRndLocation.Location.X + ButtonRndLocation.Width + CInt(HorizontalGap * ownerForm.Scale.ScaleFactor), _
                      CInt(ButtonRndLocation.Location.Y + ((ButtonRndLocation.Height - TextBoxLocationX.Height) / 2)))
            ' The second box starts after the first box's width plus twice the scaled gap. Both
            ' boxes are centred vertically on the button, rounding half pixels with CInt.
            TextBoxLocationY.Location = _
            New Point(ButtonRndLocation.Location.X + ButtonRndLocation.Width + TextBoxLocationX.Width + CInt(HorizontalGap * 2 * ownerForm.Scale.ScaleFactor), _
                      CInt(ButtonRndLocation.Location.Y + ((ButtonRndLocation.Height - TextBoxLocationY.Height) / 2)))

            TextBoxSizeWidth.Location = _
            New Point(ButtonRndSize.Location.X + ButtonRndSize.Width + CInt(HorizontalGap * ownerForm.Scale.ScaleFactor), _
                      CInt(ButtonRndSize.Location.Y + ((ButtonRndSize.Height - TextBoxSizeWidth.Height) / 2)))
            TextBoxSizeHeight.Location = _
            New Point(ButtonRndSize.Location.X + ButtonRndSize.Width + TextBoxSizeHeight.Width + CInt(HorizontalGap * 2 * ownerForm.Scale.ScaleFactor), _
                      CInt(ButtonRndSize.Location.Y + ((ButtonRndSize.Height - TextBoxSizeHeight.Height) / 2)))

            'ボタンの位置を設定
            ButtonCancel.Location = _
                New Point(Me.Size.Width - ButtonCancel.Width - (CInt(HorizontalGap * ownerForm.Scale.ScaleFactor)), _
                               Me.Height - ButtonCancel.Height - (CInt(HorizontalGap * 2 * ownerForm.Scale.ScaleFactor)))
            ' At scale 1.0 on a 500-wide form with 75-wide buttons, Cancel's X is 500 − 75 − 27 =
            ' 398 and OK's X is 500 − 150 − 34 = 316, which leaves a 7 pixel gap. All three
            ' buttons sit at Height minus their height minus 54.
            ButtonOK.Location = _
                New Point(Me.Size.Width - ButtonCancel.Width - ButtonOK.Width - (CInt((HorizontalGap + LayoutMarginY) * ownerForm.Scale.ScaleFactor)), _
                               Me.Height - ButtonOK.Height - (CInt(HorizontalGap * 2 * ownerForm.Scale.ScaleFactor)))
            ' With the same numbers None's X is 500 − 225 − 41 = 234, again 7 pixels left of OK.
            ButtonNone.Location = _
                New Point(Me.Size.Width - ButtonCancel.Width - ButtonOK.Width - ButtonNone.Width - (CInt((HorizontalGap + LayoutMarginY * 2) * ownerForm.Scale.ScaleFactor)), _
                               Me.Height - ButtonNone.Height - (CInt(HorizontalGap * 2 * ownerForm.Scale.ScaleFactor)))

        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' 移動時の処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C00_Form_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Any move refreshes the position text boxes, whether it comes from dragging, the arrow
        ' keys or the rounding button.
        Try
            '表示上の位置を設定
            TextBoxLocationX.Text = CStr(Me.Location.X)
            TextBoxLocationY.Text = CStr(Me.Location.Y)
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' 位置の丸めボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C20_BtnClickXYAxis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRndLocation.Click
        Try
            ' Both coordinates go through the owner's RoundToPrecision with 1. Setting Location
            ' raises Move, which updates the text boxes.
            Location = _
                New Point(ownerForm.DialogHelper.Api.RoundToPrecision(Me.Location.X, 1), _
                          ownerForm.DialogHelper.Api.RoundToPrecision(Me.Location.Y, 1))
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub


    ''' <summary>
    ''' キーダウン時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub txt_position_x_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxLocationX.KeyDown
        Try
            ' Backspace is swallowed, so the position boxes cannot be edited with it; the form's
            ' KeyDown handles the arrow keys.
            If e.KeyCode = Keys.Back Then
                'バックスペースの場合
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' キーダウン時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub txt_position_y_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxLocationY.KeyDown
        Try
            If e.KeyCode = Keys.Back Then
                'バックスペースの場合
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' サイズの丸めボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C21_BtnClickCurrentSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRndSize.Click
        ' Rounds the stored frame size with the owner's helper, then lets ApplySize clamp it and
        ' rewrites both size text boxes with the result.
        Dim roundedWidth As Integer = 0
        Dim roundedHeight As Integer = 0
        Try

            roundedWidth = ownerForm.DialogHelper.Api.RoundToPrecision(Me.sizeWidthRnd, 1)
            roundedHeight = ownerForm.DialogHelper.Api.RoundToPrecision(Me.sizeHeightRnd, 1)

            'サイズを反映
            ApplySize(roundedWidth, roundedHeight)
            C06_btn_pos()

            'TextBoxの変更処理中と設定
            changeWidthNowTextBoxSizeXTextChanged = True
            ' The flags are set after ApplySize, so the clearing by Resize's Finally cannot undo
            ' them before the text writes below.
            changeHeightNowTextBoxSizeYTextChanged = True

            TextBoxSizeWidth.Text = CStr(Me.sizeWidthRnd)
            ' The text shows the fields after ApplySize clamped them, not the raw rounded values.
            TextBoxSizeHeight.Text = CStr(Me.sizeHeightRnd)
        Catch ex As Exception
            '例外は無視する
        Finally
            'TextBoxの変更処理中フラグを解除
            changeWidthNowTextBoxSizeXTextChanged = False
            changeHeightNowTextBoxSizeYTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' 幅のキーダウン時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C25_SizeWidthTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxSizeWidth.KeyDown
        ' Only Enter commits the typed width; every other key is passed on to the text box.
        Dim x As Integer = 0

        Try
            If e.KeyCode = Keys.Return Then
                '未入力の場合は現在の幅を表示
                If String.IsNullOrEmpty(TextBoxSizeWidth.Text.Trim()) Then
                    ' An empty box on Enter is refilled with the current width, which then parses
                    ' and leaves the size as it was.
                    TextBoxSizeWidth.Text = Me.sizeWidthRnd.ToString()
                End If

                If Integer.TryParse(TextBoxSizeWidth.Text, x) Then
                    '範囲内に収める
                    If x < MinimumSizeClamp Then
                        ' For example, "30" becomes 50. ApplySize then shows a 50-wide frame
                        ' through PictureBoxInnerAreaSet while the form stays at its minimum
                        ' width.
                        x = MinimumSizeClamp
                    End If
                    If x > MaximumWidthLimit Then
                        x = MaximumWidthLimit
                    End If
                Else
                    ' Text that does not parse falls back to the current width, so the comparison
                    ' below finds no change.
                    x = Me.sizeWidthRnd
                End If

                ' An unchanged value skips relayout. Writing the text afterwards raises
                ' TextChanged, which applies the same value once more.
                If x <> Me.sizeWidthRnd Then
                    ApplySize(x, Me.sizeHeightRnd)
                    C06_btn_pos()
                    TextBoxSizeWidth.Text = x.ToString()
                End If

                ' Suppressing the key press keeps Enter from reaching the text box as a character.
                e.SuppressKeyPress = True
            Else
                e.SuppressKeyPress = False
            End If
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' 高さのキーダウン時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C25_SizeHeightTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxSizeHeight.KeyDown
        ' Same steps as the width handler, but the upper bound is MaximumHeightLimit and only the
        ' height changes.
        Dim x As Integer = 0

        Try
            If e.KeyCode = Keys.Return Then
                '未入力の場合は現在の高さを表示
                If String.IsNullOrEmpty(TextBoxSizeHeight.Text.Trim()) Then
                    TextBoxSizeHeight.Text = Me.sizeHeightRnd.ToString()
                End If

                If Integer.TryParse(TextBoxSizeHeight.Text, x) Then
                    '範囲内に収める
                    If x < MinimumSizeClamp Then
                        x = MinimumSizeClamp
                    End If
                    If x > MaximumHeightLimit Then
                        x = MaximumHeightLimit
                    End If
                Else
                    x = Me.sizeHeightRnd
                End If

                If x <> Me.sizeHeightRnd Then
                    ApplySize(Me.sizeWidthRnd, x)
                    C06_btn_pos()
                    TextBoxSizeHeight.Text = x.ToString()
                End If

                e.SuppressKeyPress = True
            Else
                e.SuppressKeyPress = False
            End If
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub

    ''' <summary>
    ''' ダイアログキーの処理
    ''' </summary>
    ''' <param name="keyData">キー</param>
    ''' <returns>処理済みの場合True</returns>
    <UIPermission(SecurityAction.PermitOnly, Window:=UIPermissionWindow.SafeTopLevelWindows)>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Enter and Escape act as OK and Cancel in every mode. Other dialog keys get the default
        ' handling only in size mode.
        Dim ret As Boolean

        Try
            Select Case keyData
                ' C04 only closes the form when ownerForm is set; otherwise it returns quietly and
                ' the key is still reported as handled.
                Case Keys.Enter
                    C04_ButtonOK_Click(Nothing, Nothing)
                    Return True
                Case Keys.Escape
                    C10_ButtonCancel_Click(Nothing, Nothing)
                    Return True
            End Select

            'サイズ設定時のみ既定の処理を行う
            Select Case Mode
                ' In size mode, keys such as Tab still move focus between the controls.
                Case ModeSize
                    ret = MyBase.ProcessDialogKey(keyData)

                Case Else
                    ' In location and ModeNone the key is reported as handled with no action, so
                    ' Tab and similar keys do nothing.
                    ret = True
            End Select

        Catch ex As Exception
            ' False lets the key continue through the normal processing.
            ret = False
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' キーダウン時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C16_FormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Arrow keys move the form in location mode and change the frame in size mode, by 1 or by
        ' 10 with Shift. Each handled arrow exits at once, and the Finally still runs.
        Try
            ' KeyPreview is on, so this sees keys before the focused control. Mode is read from
            ' ownerForm.LocationDialog, not from this form's Mode field.
            Select Case ownerForm.LocationDialog.Mode
                ' Moves go through Location, so Move refreshes the position text boxes after each
                ' step.
                Case ModeLocation

                    Select Case e.KeyCode

                        Case Keys.Up
                            If e.Shift Then
                                'シフトの場合は10移動
                                If Me.Location.Y >= Screen.FromPoint(Me.Location).Bounds.Y Then
                                    Me.Location = New Point(Me.Location.X, Me.Location.Y - 10)
                                End If
                            Else
                                '1移動
                                If Me.Location.Y >= Screen.FromPoint(Me.Location).Bounds.Y Then
                                    Me.Location = New Point(Me.Location.X, Me.Location.Y - 1)
                                End If
                            End If
                            Exit Sub

                        Case Keys.Down
                            If e.Shift Then
                                'シフトの場合は10移動
                                If Me.Location.Y <= Screen.FromPoint(Me.Location).Bounds.Y + Screen.FromPoint(Me.Location).Bounds.Height Then
                                    Me.Location = New Point(Me.Location.X, Me.Location.Y + 10)
                                End If
                            Else
                                '1移動
                                If Me.Location.Y <= Screen.FromPoint(Me.Location).Bounds.Y + Screen.FromPoint(Me.Location).Bounds.Height Then
                                    Me.Location = New Point(Me.Location.X, Me.Location.Y + 1)
                                End If
                            End If
                            Exit Sub

                        Case Keys.Right
                            If e.Shift Then
                                'シフトの場合は10移動
                                If Me.Location.X <= Screen.FromPoint(Me.Location).Bounds.X + Screen.FromPoint(Me.Location).Bounds.Width Then
                                    Me.Location = New Point(Me.Location.X + 10, Me.Location.Y)
                                End If
                            Else
                                '1移動
                                If Me.Location.X <= Screen.FromPoint(Me.Location).Bounds.X + Screen.FromPoint(Me.Location).Bounds.Width Then
                                    Me.Location = New Point(Me.Location.X + 1, Me.Location.Y)
                                End If
                            End If
                            Exit Sub

                        Case Keys.Left
                            If e.Shift Then
                                'シフトの場合は10移動
                                If Me.Location.X >= Screen.FromPoint(Me.Location).Bounds.X Then
                                    Me.Location = New Point(Me.Location.X - 10, Me.Location.Y)
                                End If
                            Else
                                '1移動
                                If Me.Location.X >= Screen.FromPoint(Me.Location).Bounds.X Then
                                    Me.Location = New Point(Me.Location.X - 1, Me.Location.Y)
                                End If
                            End If
                            Exit Sub

                    End Select

                ' Up and Left shrink the frame and Down and Right grow it. The fields change first
                ' and ApplySize then clamps them.
                Case ModeSize

                    'TextBoxの変更処理中と設定
                    Me.changeWidthNowTextBoxSizeXTextChanged = True
                    ' These flags are cleared by Resize's Finally once ApplySize resizes the form,
                    ' so the text writes below can raise TextChanged, which applies the same value
                    ' again.
                    Me.changeHeightNowTextBoxSizeYTextChanged = True

                    Select Case e.KeyCode
                        Case Keys.Up
                            If e.Shift Then
                                'シフトの場合
                                Me.sizeHeightRnd -= 10
                            Else
                                'デクリメント
                                Me.sizeHeightRnd -= 1
                            End If
                            ' At a height of 50, Up gives 49 and ApplySize clamps it back to 50,
                            ' so the text box shows 50 again.
                            ApplySize(Me.sizeWidthRnd, Me.sizeHeightRnd)
                            C06_btn_pos()

                            ' The text shows the clamped field, not the value before clamping.
                            TextBoxSizeHeight.Text = Me.sizeHeightRnd.ToString()
                            Exit Sub

                        Case Keys.Down
                            If e.Shift Then
                                'シフトの場合
                                Me.sizeHeightRnd += 10
                            Else
                                'インクリメント
                                Me.sizeHeightRnd += 1
                            End If
                            ApplySize(Me.sizeWidthRnd, Me.sizeHeightRnd)
                            C06_btn_pos()

                            TextBoxSizeHeight.Text = Me.sizeHeightRnd.ToString()
                            Exit Sub

                        Case Keys.Right
                            If e.Shift Then
                                'シフトの場合
                                Me.sizeWidthRnd += 10
                            Else
                                'インクリメント
                                Me.sizeWidthRnd += 1
                            End If
                            ApplySize(Me.sizeWidthRnd, Me.sizeHeightRnd)
                            C06_btn_pos()

                            TextBoxSizeWidth.Text = Me.sizeWidthRnd.ToString()
                            Exit Sub

                        Case Keys.Left
                            If e.Shift Then
                                'シフトの場合
                                Me.sizeWidthRnd -= 10
                            Else
                                'デクリメント
                                Me.sizeWidthRnd -= 1
                            End If
                            ApplySize(Me.sizeWidthRnd, Me.sizeHeightRnd)
                            C06_btn_pos()

                            TextBoxSizeWidth.Text = Me.sizeWidthRnd.ToString()
                            Exit Sub
                    End Select

                ' Keys not handled above, including non-arrow keys in location mode, go to this
                ' form's ProcessDialogKey, so Enter and Escape accept or cancel from here as well.
                ' Its return value is ignored.
                Case Else
                    '無処理
            End Select

            'ダイアログキーとして処理
            ProcessDialogKey(e.KeyData)
        Catch ex As Exception
            '例外は無視する
        Finally
            ' Also after an arrow key whose clamped size leaves the form as it was, so no Resize
            ' clears the flags.
            'TextBoxの変更処理中フラグを解除
            Me.changeWidthNowTextBoxSizeXTextChanged = False
            Me.changeHeightNowTextBoxSizeYTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' 幅の入力後処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C26_TxtSizeTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
   Handles TextBoxSizeWidth.TextChanged
        ' Applies the width while the user types, so the frame follows each keystroke.
        Dim x As Integer = 0

        ' Skipped before Load ends, while the code itself writes this box, and for empty text,
        ' which is what the Enter handler leaves behind.
        If Not Me.ChangeSizeNow AndAlso Not Me.changeWidthNowTextBoxSizeXTextChanged _
            AndAlso Not String.IsNullOrEmpty(TextBoxSizeWidth.Text.Trim()) Then
            Try

                '幅TextBoxの変更処理中と設定
                Me.changeWidthNowTextBoxSizeXTextChanged = True

                '数値に変換できない場合は現在の幅
                If Not Integer.TryParse(TextBoxSizeWidth.Text.Trim(), x) Then
                    ' Text that does not parse re-applies the current width, which leaves the
                    ' frame unchanged.
                    x = sizeWidthRnd
                End If

                ' Intermediate values are applied as well. Typing "300" applies 50 (from "3",
                ' clamped), then 50 (from "30"), then 300.
                ApplySize(x, Me.sizeHeightRnd)

                C06_btn_pos()
            Catch ex As Exception

            Finally
                '幅TextBoxの変更処理中フラグを解除
                Me.changeWidthNowTextBoxSizeXTextChanged = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 高さの入力後処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C27_TxtSizeTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
   Handles TextBoxSizeHeight.TextChanged
        ' Same steps as the width handler, for the height box.
        Dim x As Integer = 0

        If Not Me.ChangeSizeNow AndAlso Not Me.changeHeightNowTextBoxSizeYTextChanged _
            AndAlso Not String.IsNullOrEmpty(TextBoxSizeHeight.Text.Trim()) Then
            Try

                '高さTextBoxの変更処理中と設定
                Me.changeHeightNowTextBoxSizeYTextChanged = True

                '数値に変換できない場合は現在の高さ
                If Not Integer.TryParse(TextBoxSizeHeight.Text.Trim(), x) Then
                    x = sizeHeightRnd
                End If

                ApplySize(Me.sizeWidthRnd, x)

                C06_btn_pos()
            Catch ex As Exception

            Finally
                '高さTextBoxの変更処理中フラグを解除
                Me.changeHeightNowTextBoxSizeYTextChanged = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' フォーカス時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub Txt_size_width_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSizeWidth.Enter
        ' Entering the box clears it so that the user types a fresh value. The flag stops this
        ' from counting as input, although empty text would be skipped anyway.
        Try
            '幅TextBoxの変更処理中と設定
            Me.changeWidthNowTextBoxSizeXTextChanged = True

            TextBoxSizeWidth.Text = ""
        Catch ex As Exception

        Finally
            '幅TextBoxの変更処理中フラグを解除
            Me.changeWidthNowTextBoxSizeXTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' フォーカス時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub Txt_size_height_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSizeHeight.Enter
        Try
            '高さTextBoxの変更処理中と設定
            Me.changeHeightNowTextBoxSizeYTextChanged = True

            TextBoxSizeHeight.Text = ""
        Catch ex As Exception

        Finally
            '高さTextBoxの変更処理中フラグを解除
            Me.changeHeightNowTextBoxSizeYTextChanged = False

        End Try
    End Sub

    ''' <summary>
    ''' フォーカス離脱時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub Txt_size_width_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSizeWidth.Leave
        ' On leaving, a number becomes the frame width after ApplySize clamps it; other text
        ' restores the current width.
        Dim widthValue As Integer = 0

        Try
            '幅TextBoxの変更処理中と設定
            Me.changeWidthNowTextBoxSizeXTextChanged = True

            '入力値が数字の場合
            If Integer.TryParse(TextBoxSizeWidth.Text, widthValue) Then

                ' The raw value is stored first and ApplySize then clamps it, so "20" ends as 50
                ' both in the field and in the box.
                sizeWidthRnd = widthValue
                '表示サイズとして反映
                ApplySize(Me.sizeWidthRnd, Me.sizeHeightRnd)

                '表示上の幅を設定
                TextBoxSizeWidth.Text = sizeWidthRnd.ToString()

            Else

                '上記以外の場合、現在の幅を再表示
                TextBoxSizeWidth.Text = sizeWidthRnd.ToString()

            End If

        Catch ex As Exception

        Finally
            '幅TextBoxの変更処理中フラグを解除
            Me.changeWidthNowTextBoxSizeXTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' フォーカス離脱時処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub Txt_size_height_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSizeHeight.Leave
        ' Same steps as the width Leave handler, applied to the height.
        Dim y As Integer = 0

        Try
            '高さTextBoxの変更処理中と設定
            Me.changeHeightNowTextBoxSizeYTextChanged = True

            '入力値が数字の場合
            If Integer.TryParse(TextBoxSizeHeight.Text, y) Then

                sizeHeightRnd = y

                '表示サイズとして反映
                ApplySize(Me.sizeWidthRnd, Me.sizeHeightRnd)

                '表示上の高さを設定
                TextBoxSizeHeight.Text = sizeHeightRnd.ToString()

            Else
                '入力値が数字以外の場合、再表示
                TextBoxSizeHeight.Text = sizeHeightRnd.ToString()

            End If

        Catch ex As Exception

        Finally
            '高さTextBoxの変更処理中フラグを解除
            Me.changeHeightNowTextBoxSizeYTextChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' 表示状態変更時の処理
    ''' </summary>
    ''' <param name="sender">イベントの送信元</param>
    ''' <param name="e">イベント発生時の状態</param>
    Private Sub C14_Form_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Try
            ' Runs before Shown on first display, so this is where the one-time width nudge
            ' normally happens.
            If Me._pendingInitialResize Then
                'サイズ補正処理中と設定
                Me.ChangeSizeNowCorrectionSizeErrCheck = True
                '幅を一度変えて戻し、再描画させる
                If Me.Width > MinimumWidth + WidthAdjustValue Then
                    Me.Width -= 1
                    Me.Width += 1
                Else
                    Me.Width += 1
                    Me.Width -= 1
                End If
                'サイズ補正処理中でないことを示すフラグ解除
                Me.ChangeSizeNowCorrectionSizeErrCheck = False
                '初回表示時の補正処理は完了
                Me._pendingInitialResize = False
            End If

            ' Also runs whenever visibility changes, including when the form is hidden.
            If Mode = ModeLocation Then
                'フォーカス設定
                TextBoxLocationX.Focus()
            ElseIf Mode = ModeSize Then
                'フォーカス設定
                TextBoxSizeWidth.Focus()
            End If

        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub
#End Region 'イベント

#Region "関数"
    ''' <summary>
    ''' 設定枠のサイズを反映する
    ''' </summary>
    ''' <param name="sizeWidth">幅</param>
    ''' <param name="sizeHeight">高さ</param>
    Protected Friend Sub ApplySize(sizeWidth As Integer, sizeHeight As Integer)
        ' Clamps the requested frame, sizes the form to the frame plus the adjust values but never
        ' below MinimumSize, and shows PictureBoxInnerAreaSet when the frame is smaller than that
        ' minimum. The correction flag keeps Resize from reading the size back.
        Try
            'サイズ補正処理中と設定
            Me.ChangeSizeNowCorrectionSizeErrCheck = True

            '範囲内に収める
            Me.sizeWidthRnd = CInt(IIf(sizeWidth >= MaximumWidthLimit, MaximumWidthLimit, _
                                       IIf(sizeWidth <= MinimumSizeClamp, MinimumSizeClamp, sizeWidth)))
            ' Both values are clamped to 50..32640; for example a width of 40000 becomes 32640 and
            ' a height of 10 becomes 50.
            Me.sizeHeightRnd = CInt(IIf(sizeHeight >= MaximumHeightLimit, MaximumHeightLimit, _
                                        IIf(sizeHeight <= MinimumSizeClamp, MinimumSizeClamp, sizeHeight)))

            ' MinimumSize is the outer minimum (414×257 at scale 1.0), so a frame is only shown by
            ' the form itself when it reaches that size.
            If Me.sizeWidthRnd >= Me.MinimumSize.Width Then
                If Me.sizeHeightRnd >= Me.MinimumSize.Height Then
                    '非表示にする
                    Me.PictureBoxInnerAreaSet.Visible = False

                    ' Here the frame is at least the minimum, so the form becomes frame plus
                    ' adjust, for example 486×293 gives a 500×300 form at scale 1.0.
                    Me.Size = New Size(CInt(IIf(Me.sizeWidthRnd > Me.MinimumSize.Width, Me.sizeWidthRnd, Me.MinimumSize.Width) + WidthAdjustValue), _
                                       CInt(IIf(Me.sizeHeightRnd > Me.MinimumSize.Height, Me.sizeHeightRnd, Me.MinimumSize.Height) + HeightAdjustValue))
                    ' Exit Sub still runs the Finally, which clears the correction flag.
                    Exit Sub
                End If
            End If

            '最小サイズ未満の場合は内側の枠で表示
            Me.PictureBoxInnerAreaSet.Visible = True

            ' A dimension below the minimum keeps the form at the minimum on that side, so a 50×50
            ' frame gives a 428×264 form at scale 1.0.
            Me.Size = New Size(CInt(IIf(Me.sizeWidthRnd > Me.MinimumSize.Width, Me.sizeWidthRnd, Me.MinimumSize.Width) + WidthAdjustValue), _
                               CInt(IIf(Me.sizeHeightRnd > Me.MinimumSize.Height, Me.sizeHeightRnd, Me.MinimumSize.Height) + HeightAdjustValue))

            ' The inner box is the frame less 1 in width, and less the tool-window caption height
            ' and 8 in height, so it marks the requested area inside the larger form.
            Me.PictureBoxInnerAreaSet.Size = New Size(Me.sizeWidthRnd - 1, Me.sizeHeightRnd - SystemInformation.ToolWindowCaptionHeight - ToolWindowOffset)
        Catch ex As Exception
            '例外は無視する
        Finally
            'サイズ補正処理中でないことを示すフラグ解除
            Me.ChangeSizeNowCorrectionSizeErrCheck = False
        End Try
    End Sub

    ''' <summary>
    ''' 表示倍率に合わせて補正値を設定する
    ''' </summary>
    ''' <param name="sizeFont">表示倍率</param>
    Friend Sub ApplyScale(sizeFont As Single)
        ' The adjust values start at 14 and 7 at scale 1.0. At 1.5 they become 14 + 0.5 × 8 = 18
        ' and 7 + 0.5 × 4 = 9. Both call sites pass the owner's Scale.ScaleFactor.
        Try
            '幅の補正値
            WidthAdjustValue = CInt(BasePaddingX + (sizeFont - 1.0F) * 8)
            '高さの補正値
            HeightAdjustValue = CInt(BasePaddingY + (sizeFont - 1.0F) * 4)
        Catch ex As Exception
            '例外は無視する
        End Try
    End Sub
#End Region '関数

End Class
