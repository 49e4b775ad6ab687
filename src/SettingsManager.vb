''' <summary>
''' Holds the program's settings model and converts it between in-memory structures and a flat
''' string dictionary. LoadEnvironment sets start values for the run-time EnvironmentInfo, and
''' ApplyDefaultSettings does the same for the saved SettingsData. ExportSettings turns the global
''' flags and one settings group into "TAG,Name" keys. ImportSettings reads such a dictionary back
''' into group 0 of a fresh SettingsData and falls back to the defaults on any error. MergeSettings
''' and CopySettingsGroups copy SettingsData either whole or by folding one incoming group into the
''' existing group list. The SettingsForm given to the constructor supplies the minimum form size,
''' the array-copy and on/off helpers, message texts and the selected group index, and GetMessage
''' and three Raise methods serve that form.
''' </summary>
Public Class SettingsManager
    '-------------------------------------------------------------------------------
    '定数宣言
    '-------------------------------------------------------------------------------
    Friend Const SerialIdLabel As String = "シリアルID："
    Friend Const AccelerationCursorName As String = "トランザム・カーソル（加速）"
    'カウントダウンに使用する関数 ShowWindowの引数
    Friend Const Slot0 As Integer = &H0          'カウントダウンウィンドウ非表示
    Friend Const Slot1 As Integer = &H1          'アクティブにして表示する｡
    Friend Const Slot2 As Integer = &H2          'アクティブにしないで最小化
    Friend Const Slot3 As Integer = &H3          'アクティブにして最大化
    Friend Const Slot4 As Integer = &H4          'アクティブにしないで元に戻す
    Friend Const Slot5 As Integer = &H5          'アクティブにして元に戻す
    Friend Const Slot6 As Integer = &H6          'アクティブにしないで最小化
    Friend Const Slot7 As Integer = &H7          '非アクティブ表示

    Friend Const KeyBufferSize As Integer = 64
    Friend Const HashLength As Integer = 32
    Friend Const TokenLength As Integer = 32
    ''' <summary>
    ''' ApplyDefaultSettings gives the first group this name, and ImportSettings uses it when a
    ''' group name is empty. During a partial MergeSettings, any group at an index above 0 that
    ''' carries this name is dropped.
    ''' </summary>
    Friend Const DefaultGroupName As String = "デフォルト"
    Friend Const WindowPositionTag As String = "MagPositionOfWindowEnv"
    Friend Const DataFileExtension As String = ".dat"

    ''' <summary>
    ''' ExportSettings adds this key with the value "99". It contains no comma, so ImportSettings,
    ''' which only handles keys containing a comma, passes over it.
    ''' </summary>
    Private Const CheckKeyName As String = "CHECKNCD"
    Friend Const PrimaryKeyMaterial As String = "PLACEHOLDER_KEY1"
    Friend Const SecondaryKeyMaterial As String = "PLACEHOLDER_KEY2"

    '-------------------------------------------------------------------------------
    '構造体宣言
    '-------------------------------------------------------------------------------
    Friend Structure NativeWindowData
        Public WindowHandle As IntPtr                         '対象ウィンドウ
        Public UsesSavedPosition As Boolean                   '設定位置に移動する
        Public LeftPosition As Integer                        '移動先の左端
        Public TopPosition As Integer                         '移動先の上端
        Public UsesSavedSize As Boolean                       '設定サイズに変更する
        Public Width As Integer                               '変更後の幅
        Public Height As Integer                              '変更後の高さ
        Public ScaledWidth As Integer                         'DPI補正後の幅
        Public ScaledHeight As Integer                        'DPI補正後の高さ
        Public IsEnabled As Boolean                           '移動対象
        Public ProcessId As Integer                           'プロセスID
        Public ProcessName As String                          'プロセス名
        Public ClassName As System.Text.StringBuilder         'クラス名
        Public WindowDpiX As UInteger                         'ウィンドウのモニターの水平DPI
        Public WindowDpiY As UInteger                         'ウィンドウのモニターの垂直DPI
        Public TargetDpiX As UInteger                         '移動先のモニターの水平DPI
        Public TargetDpiY As UInteger                         '移動先のモニターの垂直DPI
        Public TargetPoint As Point                           '移動先の左上
        Public MonitorHandle As System.IntPtr                 'モニター
        Public Bounds As WinApi.BoundsRect
    End Structure
    Friend Structure EnvironmentInfo
        ''' <summary>
        ''' LoadEnvironment fills every field here except LastError, WindowSize and PressedButton.
        ''' ImportSettings and ExportSettings never touch this structure, so none of it comes from
        ''' the settings dictionary.
        ''' </summary>
        Public AppName As String                          'ソフトウェア名称 ※擬態化でファイル名が異なるケースのため格納
        Public IsSettingsShown As Boolean                 '設定画面の表示中フラグ
        Public IsWaiting As Boolean                       '待機中（割当キー登録中）フラグ
        Public KeyCodes As Int16()                        'API呼出し時 参照渡しする必要のある実体
        Public HotkeyRow As Integer                       '押された割当キーの設定行
        Public IsWaitEnabled As Boolean                   'ステータス解除の確認ダイアログが開いているかを記憶する
        Public RegisteredOptionsHeight As Integer         '登録時に表示するオプションの高さ
        Public IsProcessPicked As Boolean                 'プロセス名取得完了フラグ
        Public ProcessPickRow As Integer                  'プロセス名を取得する設定行
        Public LastError As String                        'カウントダウン案内ウィンドウの直前のタイトル
        Public ScratchBuffer As Byte()                    'サウンドの置き場
        Public ExcludedClassNames As List(Of String)      '除外クラス名
        Public ExcludedProcessNames As List(Of String)    '除外プロセス名
        Public ScaleFactor As Single                      '表示倍率
        Public WindowSize As Size                         'フォームサイズ（DPI対応で必要）
        Public SelectedGroupIndex As Integer              '選択グループのインデックス
        Public IsEdited As Boolean                        'データ変更フラグ
        ''' <summary>
        ''' LoadEnvironment starts this at 14 and Padding at 7.
        ''' </summary>
        Public RowHeight As Integer                       '処理対象アプリとするフラグ
        Public Padding As Integer                         '処理対象アプリとするグレーゾーンフラグ
        Public ButtonPosition As Point                    'フローティングボタンの位置
        Public ActivePosition As Point                    '設定フォーム位置（我前回位置）
        Public PressedButton As MouseButtons              'マウスドラッグ時の退避ボタン
        Public EnvironmentFilePath As String              '設定の保存場所
    End Structure
    Friend Structure GroupSettings
        ''' <summary>
        ''' The seven arrays are parallel: element i of each describes item i of the group.
        ''' CopySettingsGroups sizes all seven by the AreaNames count, and ExportSettings indexes
        ''' the other six at each AreaNames position, so they must be at least as long as AreaNames.
        ''' </summary>
        Public AreaNames() As String            'AP名称
        Public ShortCutKeys() As String
        Public SizesX() As Integer
        Public SizesY() As Integer
        Public PositionsX() As Integer
        Public PositionsY() As Integer
        Public ProcessNames() As String
    End Structure
    Friend Structure SettingsData
        ''' <summary>
        ''' One complete set of settings in which GroupNames(i) names Groups(i). ExportSettings
        ''' writes only one group per dictionary, and ImportSettings fills only index 0, so a round
        ''' trip through a dictionary carries a single group.
        ''' </summary>
        Public IsStartUp As Boolean
        Public IsAutoWait As Boolean
        Public IsStatusReleased As Boolean
        Public IsMultiProcess As Boolean

        Public FormWidth As Integer
        Public FormHeight As Integer

        Public SelectedGroupName As String                                  '選択グループ名
        Public GroupNames() As String                                       '保存グループ名
        ''' <summary>
        ''' ApplyDefaultSettings, MergeSettings and CopySettingsGroups resize this array together
        ''' with GroupNames, so their lengths match after each of them.
        ''' </summary>
        Public Groups() As SettingsManager.GroupSettings
        Public IconX As Integer
        Public IconY As Integer

        ''' <summary>
        ''' Exported as ST,SerialID and HTML-decoded on import; SerialPassword is handled the same
        ''' way under ST,SerialPS.
        ''' </summary>
        Public SerialId As String
        Public SerialPassword As String
    End Structure

    '-------------------------------------------------------------------------------
    'メンバー変数宣言
    '-------------------------------------------------------------------------------
    Friend BoundsSetHandler As SettingsForm.SetBoundsCallback
    ''' <summary>
    ''' RaiseStartup invokes this delegate without a null check, so it has to be assigned before
    ''' RaiseStartup runs; ExitHandler is used the same way by RaiseExit.
    ''' </summary>
    Friend StartupHandler As SettingsForm.RefreshCallback
    Friend ExitHandler As SettingsForm.RedrawCallback
    ''' <summary>
    ''' Set once by the constructor. ApplyDefaultSettings reads its MinimumSize, the copy methods
    ''' use its DialogHelper.CloneArray, and ExportSettings and ImportSettings use its
    ''' DialogHelper.Api, Config messages and GetSelectedGroupIndex.
    ''' </summary>
    Private ownerForm As SettingsForm

    '-------------------------------------------------------------------------------
    'メソッド
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    ' 機能      : コンストラクタ
    '-------------------------------------------------------------------------------
    Public Sub New(ByRef owner As SettingsForm)
        ' Only the reference is kept. Every method that reads ownerForm fails if owner is Nothing,
        ' including ApplyDefaultSettings, which the copy and import methods call to reset.
        ownerForm = owner
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : バージョン別バッファ用構造体の初期化
    '-------------------------------------------------------------------------------
    Friend Sub LoadEnvironment(ByRef env As EnvironmentInfo)
        '乱数生成器
        Dim rng As New Random
        '瞬間表示（メイン＆モーダルフォーム位置）
        Dim centerX As Integer
        Dim centerY As Integer
        'このシステムのAssembly情報
        Dim thisAssembly As System.Reflection.Assembly = Me.GetType().Assembly

        ' The fields are set one after another inside a single Try whose Catch does nothing. If a
        ' step throws, the fields set before it keep their new values and the ones after it keep
        ' whatever env held on entry.
        Try
            '製品名称
            env.AppName = thisAssembly.GetName.Name
            '----------------------------------------------------------------------
            'タスクトレイ情報初期化 & その他
            '----------------------------------------------------------------------
            '設定画面は非表示
            env.IsSettingsShown = False
            '待機していない
            env.IsWaiting = False
            ' An upper bound of 0 gives a one-element array holding 0.
            ReDim env.KeyCodes(0)
            '押された割当キーの設定行
            env.HotkeyRow = 0
            'ステータス解除の確認ダイアログは閉じている
            env.IsWaitEnabled = False
            '登録時のオプションは非表示
            env.RegisteredOptionsHeight = 0
            'プロセス名取得完了フラグ
            env.IsProcessPicked = False
            'プロセス名を取得する設定行なし
            env.ProcessPickRow = -1
            'サウンド
            ReDim env.ScratchBuffer(rng.Next(0, 5))
            '他のクラスネームでも比較処理させたい場合ここに追加する
            env.ExcludedClassNames =
            New System.Collections.Generic.List(Of String) From {
            "Shell_TrayWnd",
            "Shell_SecondaryTrayWnd",
            "ReBarWindow32",
            "DV2ControlHost",
            "Start",
            "WorkerW",
            "Progman",
            "EdgeUiInputTopWndClass",
            "ApplicationFrameWindow",
            "ThumbnailDeviceHelperWnd",
            "DummyDWMListenerWindow"
            }
            'AntiLockした想定では計測位置がウィンドウサイズ側の画面外にあるため除外必須のフォームがここに入る
            env.ExcludedProcessNames =
            New System.Collections.Generic.List(Of String) From {
            "MagTrayMenu",
            "MagRoleArrow",
            "MagPositionOfWindow"
            }

            '---------------------------------------------------------------------------------------------------------------------------
            'バージョン別初期化
            '---------------------------------------------------------------------------------------------------------------------------
            'バージョン初期値セット
            env.ScaleFactor = 1.0

            ' Group 0 is the starting selection, and ScaleFactor 1.0 set above means no display
            ' scaling until something changes it.
            env.SelectedGroupIndex = 0

            'データ変更フラグ
            env.IsEdited = False

            '処理対象アプリとするフラグ
            env.RowHeight = 14

            '処理対象アプリとするグレーゾーンフラグ
            env.Padding = 7

            'フォーム表示位置（中央）
            Integer.TryParse((System.Windows.Forms.Screen.GetWorkingArea(New Point(0, 0)).Width / 2).ToString(), centerX)
            ' Both coordinates are half the width and height of the working area of the screen
            ' containing point (0, 0). For a 1920 by 1040 working area this gives (960, 520),
            ' which serves as the start position of both the floating button and the settings
            ' form. The quotient is turned into text and parsed back, and text that does not parse
            ' leaves the variable at 0.
            Integer.TryParse((System.Windows.Forms.Screen.GetWorkingArea(New Point(0, 0)).Height / 2).ToString(), centerY)
            env.ButtonPosition = New Point(centerX, centerY)
            env.ActivePosition = New Point(centerX, centerY)

            '設定保存先
            Dim settingsPath As String
            ' The path is the roaming application-data folder, then a folder named after
            ' Application.ProductName, then the executable's name without extension plus
            ' "Env.dat". For Tool.exe under product Tool this is <AppData>\Tool\ToolEnv.dat, and
            ' the folder is only composed here, not created.
            settingsPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & Application.ProductName & "\" & System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath) & "Env" & ".dat"
            env.EnvironmentFilePath = settingsPath

        Catch ex As Exception
            '※構造体内容の初期化なので何もしない
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : メイン用情報構造体の初期化
    '-------------------------------------------------------------------------------
    Friend Sub ApplyDefaultSettings(ByRef data As SettingsData)
        ' Overwrites every field of data, so earlier content is lost. ImportSettings and
        ' CopySettingsGroups call this to reset to a known state, and MergeSettings calls it to
        ' start its merged copy.
        data.IsStartUp = False
        data.IsAutoWait = False
        data.IsStatusReleased = False
        data.IsMultiProcess = False
        ' The settings window starts at the owner's minimum size, the same floor that
        ' ImportSettings clamps loaded sizes to.
        data.FormWidth = ownerForm.MinimumSize.Width
        data.FormHeight = ownerForm.MinimumSize.Height
        data.SelectedGroupName = DefaultGroupName
        ' Afterwards exactly one group exists, named DefaultGroupName, and that name is also the
        ' selected group name.
        ReDim data.GroupNames(0)
        data.GroupNames(0) = DefaultGroupName
        '各プロセス（AP）の設定分繰り返す　　☆☆ ****** 初期化では情報設定無しスタート **** しかし、設定は１つ登録にする
        ReDim data.Groups(0)
        ' An upper bound of -1 makes zero-length arrays rather than Nothing. Code testing
        ' AreaNames IsNot Nothing therefore treats this group as present, and loops over its
        ' length run zero times.
        ReDim data.Groups(0).AreaNames(-1)
        ReDim data.Groups(0).ShortCutKeys(-1)
        ReDim data.Groups(0).SizesX(-1)
        ReDim data.Groups(0).SizesY(-1)
        ReDim data.Groups(0).PositionsX(-1)
        ReDim data.Groups(0).PositionsY(-1)
        ReDim data.Groups(0).ProcessNames(-1)

        ' The icon starts 10 pixels right of and below the top-left corner of the primary screen's
        ' working area; a working area starting at (0, 40) gives (10, 50).
        data.IconX = 10 + System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
        data.IconY = 10 + System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top

        ' Empty serial fields are exported as empty values and read back unchanged.
        data.SerialId = ""
        data.SerialPassword = ""
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : コピー
    '-------------------------------------------------------------------------------
    Friend Sub MergeSettings(ByVal source As SettingsData, ByRef target As SettingsData, ByVal isPartial As Boolean)
        ' With isPartial False, copies the scalar fields and group 0 of source into target and
        ' leaves target's other groups alone. With isPartial True, it keeps target's groups and
        ' appends source's group 0 after them through CopySettingsGroups. Every exception is
        ' swallowed, so a failure leaves target with whatever was copied before it.
        Try
            If isPartial = False Then
                target.IsStartUp = source.IsStartUp
                target.IsAutoWait = source.IsAutoWait
                target.IsStatusReleased = source.IsStatusReleased
                target.IsMultiProcess = source.IsMultiProcess
                target.FormWidth = source.FormWidth
                target.FormHeight = source.FormHeight
                target.SelectedGroupName = source.SelectedGroupName
                ' Only index 0 is written, so a full copy never changes target's group count.
                ' target.GroupNames must already hold an element, or this throws and the remaining
                ' fields stay as they were.
                target.GroupNames(0) = source.GroupNames(0)

                ' When source group 0 has no AreaNames array, target group 0 keeps its previous
                ' items. The other six arrays are read whenever AreaNames is present.
                If source.Groups(0).AreaNames IsNot Nothing Then

                    ownerForm.DialogHelper.CloneArray(source.Groups(0).AreaNames, target.Groups(0).AreaNames)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).ShortCutKeys, target.Groups(0).ShortCutKeys)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).SizesX, target.Groups(0).SizesX)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).SizesY, target.Groups(0).SizesY)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).PositionsX, target.Groups(0).PositionsX)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).PositionsY, target.Groups(0).PositionsY)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).ProcessNames, target.Groups(0).ProcessNames)
                End If
                ' Icon position and serial fields are copied only in this full branch. In the
                ' partial branch CopySettingsGroups decides, and it keeps target's own values when
                ' target already has groups.
                target.IconX = source.IconX
                target.IconY = source.IconY
                target.SerialId = source.SerialId
                target.SerialPassword = source.SerialPassword
            Else
                '全部コピーではない
                '全体情報のリサイズ ※ただし、参照元（source）にデフォルトが存在するならば、比較先（target）にも必ず存在する。構造物（SettingsData）として扱う
                Dim groupCount As Integer = target.GroupNames.Length  '渡されたMyInていと基本情報設定数
                ' savedCount starts at -1 and ends at the highest slot used, so after the first
                ' loop savedCount + 1 equals the number of target groups kept.
                Dim savedCount As Integer = -1                        '処理アプリ（選択しない情報の存在数）
                Dim merged As SettingsData                            'デフォルト＋非選択データの登録

                '初期化
                merged = New SettingsData
                ' merged starts from the defaults so its scalar fields hold valid values.
                ' CopySettingsGroups copies those scalars into target only when target has no
                ' groups.
                ApplyDefaultSettings(merged)

                '１．渡されたデータ内の保存データが選択データではないデータ数をカウントする
                For groupIndex As Integer = 0 To (groupCount - 1)
                    '空文字チェック
                    If (String.IsNullOrEmpty(target.GroupNames(groupIndex))) Then
                        ' Groups whose name is empty or Nothing are left out of the merge
                        ' entirely.
                        Continue For
                    End If
                    'デフォルト固定の場合は次を参照
                    If (groupIndex <= 0) OrElse (Not target.GroupNames(groupIndex).Equals(DefaultGroupName)) Then
                        ' Every group counted here is stored by step 3, with or without items.
                        'AP数
                        savedCount += 1
                    End If
                Next
                '２．渡されたデータ内の保存データが非選択のデータと管理用データを含むデータ数を初期化しておく
                ReDim merged.GroupNames(savedCount + 1)
                ' Example: target names {DefaultGroupName, A, "", DefaultGroupName, B} keep
                ' indexes 0, 1 and 4, savedCount ends at 2, and both arrays get upper bound 3.
                ' Slots 0 to 2 receive the kept groups and slot 3 receives source's group 0.
                ReDim merged.Groups(savedCount + 1)

                '３．非選択のデータでに情報を格納する
                savedCount = -1
                ' This second pass repeats the filter of the first, so each kept group lands in a
                ' slot the first pass counted. The two conditions must stay identical, or the
                ' slots will not match the array size.
                For groupIndex As Integer = 0 To (groupCount - 1)
                    '空文字チェック
                    If (String.IsNullOrEmpty(target.GroupNames(groupIndex))) Then
                        Continue For
                    End If
                    'デフォルト固定の場合は次を参照
                    If (groupIndex <= 0) OrElse (Not target.GroupNames(groupIndex).Equals(DefaultGroupName)) Then
                        '処理数をカウントする
                        savedCount += 1
                        '名称
                        merged.GroupNames(savedCount) = target.GroupNames(groupIndex)
                        '非選択
                        If (target.Groups(groupIndex).AreaNames IsNot Nothing) Then
                            ' A kept group whose AreaNames is Nothing gets only its name in
                            ' merged. Its slot keeps Nothing arrays, which CopySettingsGroups then
                            ' passes over.
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).AreaNames, merged.Groups(savedCount).AreaNames)
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).ShortCutKeys, merged.Groups(savedCount).ShortCutKeys)
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).SizesX, merged.Groups(savedCount).SizesX)
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).SizesY, merged.Groups(savedCount).SizesY)
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).PositionsX, merged.Groups(savedCount).PositionsX)
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).PositionsY, merged.Groups(savedCount).PositionsY)
                            ownerForm.DialogHelper.CloneArray(target.Groups(groupIndex).ProcessNames, merged.Groups(savedCount).ProcessNames)
                        End If
                    End If
                Next

                '５．デフォルト情報を設定する（最後の情報のデフォルト情報で設定してしまう）
                merged.GroupNames(savedCount + 1) = source.GroupNames(0)
                ' Source's group 0 always goes last, after the kept target groups, even when its
                ' name equals one of theirs. If its name is DefaultGroupName, the next partial
                ' merge drops it, because it then sits at an index above 0.
                If (source.Groups(0).AreaNames IsNot Nothing) Then

                    ownerForm.DialogHelper.CloneArray(source.Groups(0).AreaNames, merged.Groups(savedCount + 1).AreaNames)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).ShortCutKeys, merged.Groups(savedCount + 1).ShortCutKeys)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).SizesX, merged.Groups(savedCount + 1).SizesX)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).SizesY, merged.Groups(savedCount + 1).SizesY)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).PositionsX, merged.Groups(savedCount + 1).PositionsX)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).PositionsY, merged.Groups(savedCount + 1).PositionsY)
                    ownerForm.DialogHelper.CloneArray(source.Groups(0).ProcessNames, merged.Groups(savedCount + 1).ProcessNames)
                End If

                '６．実行
                CopySettingsGroups(merged, target, isPartial)

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Replaces target's group list with a copy of source's. It also copies the scalar fields when
    ''' copyAll is chosen below: always for a full copy, and for a partial copy only when target has
    ''' no groups yet. A NullReferenceException, for example from a source without GroupNames,
    ''' resets target to the defaults. Any other exception is swallowed and leaves target part-way
    ''' copied.
    ''' </summary>
    Friend Sub CopySettingsGroups(ByVal source As SettingsData, ByRef target As SettingsData, ByVal isPartial As Boolean)
        Dim copyAll As Boolean = False
        Try
            ' Case 2 keeps target's own flags, form size, icon position and serial fields, so a
            ' partial merge changes only the groups.
            If isPartial = False Then
                'ケース１： 全部コピーなら必ず初期化も行うので、参照元の情報をオリジナルに反映させる
                copyAll = True
            ElseIf target.Groups IsNot Nothing AndAlso target.Groups.Length > 0 Then
                'ケース２： 新規登録ではなく、一部コピーなら参照元の情報をオリジナルに反映させる
                copyAll = False
            Else
                'ケース３： そもそも情報がなく、一部コピーならオリジナルにコピーしなくてもデフォルトが存在しないのでオブジェクトとして
                '         成り立っていないので参照元の情報をオリジナルに反映させる
                copyAll = True
            End If
            ' The flags and form size are copied before the groups, and the icon and serial fields
            ' after them. An exception in the group loop therefore leaves the first set copied and
            ' the second not.
            If copyAll = True Then
                '全体情報のリサイズ ※ただし、参照元（source）にデフォルトが存在するならば、比較先（target）にも必ず存在する。構造物（SettingsData）として扱う
                target.IsStartUp = source.IsStartUp
                target.IsAutoWait = source.IsAutoWait
                target.IsStatusReleased = source.IsStatusReleased
                target.IsMultiProcess = source.IsMultiProcess
                target.FormWidth = source.FormWidth
                target.FormHeight = source.FormHeight
                target.SelectedGroupName = source.SelectedGroupName
            End If

            '共通処理
            Dim lastIndex As Integer = source.GroupNames.Length - 1                                                                           '渡されたMyInていと基本情報設定数
            ' ReDim without Preserve discards target's previous groups. Target then has exactly as
            ' many groups as source, each starting with Nothing arrays.
            ReDim target.GroupNames(lastIndex)
            ReDim target.Groups(lastIndex)
            For groupIndex As Integer = 0 To lastIndex
                target.GroupNames(groupIndex) = source.GroupNames(groupIndex)
                ' Groups without AreaNames stay with Nothing arrays in target. ExportSettings and
                ' MergeSettings both test AreaNames for Nothing before reading items.
                If (source.Groups(groupIndex).AreaNames IsNot Nothing) Then
                    ' All seven target arrays take their size from the AreaNames count before
                    ' CloneArray fills them; three areas give each array upper bound 2.
                    Dim lastItem As Integer = source.Groups(groupIndex).AreaNames.Length - 1
                    ReDim target.Groups(groupIndex).AreaNames(lastItem)
                    ReDim target.Groups(groupIndex).ShortCutKeys(lastItem)
                    ReDim target.Groups(groupIndex).SizesX(lastItem)
                    ReDim target.Groups(groupIndex).SizesY(lastItem)
                    ReDim target.Groups(groupIndex).PositionsX(lastItem)
                    ReDim target.Groups(groupIndex).PositionsY(lastItem)
                    ReDim target.Groups(groupIndex).ProcessNames(lastItem)

                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).AreaNames, target.Groups(groupIndex).AreaNames)
                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).ShortCutKeys, target.Groups(groupIndex).ShortCutKeys)
                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).SizesX, target.Groups(groupIndex).SizesX)
                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).SizesY, target.Groups(groupIndex).SizesY)
                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).PositionsX, target.Groups(groupIndex).PositionsX)
                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).PositionsY, target.Groups(groupIndex).PositionsY)
                    ownerForm.DialogHelper.CloneArray(source.Groups(groupIndex).ProcessNames, target.Groups(groupIndex).ProcessNames)
                End If
            Next

            If copyAll = True Then
                'ケース１，ケース３
                target.IconX = source.IconX
                target.IconY = source.IconY
                target.SerialId = source.SerialId
                target.SerialPassword = source.SerialPassword
            End If
        Catch ex0 As NullReferenceException
            '初期化
            ApplyDefaultSettings(target)
        Catch ex As Exception
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : データオブジェクトを辞書につめて返す
    '-------------------------------------------------------------------------------
    Friend Function ExportSettings(ByVal data As SettingsData, ByVal isPartial As Boolean) As Dictionary(Of String, String)

        '変数宣言
        Dim result As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' Produces one flat dictionary whose keys are a type tag (ST, BL or IN), a comma and a
        ' field name, with string values. Only one group is written: group 0 when isPartial is
        ' True, otherwise the group at the index the owning form reports as selected. Any
        ' exception empties the dictionary, such as a duplicate key, a bad index or an item array
        ' shorter than AreaNames, so the caller gets either the full set of keys or none.
        Dim selectedIndex As Integer = 0

        Try
            'インデックス番号
            selectedIndex = ownerForm.GetSelectedGroupIndex(data)

            ' Api belongs to the owning form. Its BoolToOnOff writes each flag as text, which
            ' ImportSettings reads back with OnOffToBool.
            With ownerForm.DialogHelper.Api

                '構造体情報を辞書に入れる
                'ソフト名
                result.Add("ST,Software", Application.ProductName)
                'バージョン
                result.Add("ST,Version", Application.ProductVersion)
                'フラグ情報
                result.Add("BL,StartUpFlg", .BoolToOnOff(data.IsStartUp))                  'スタートアップフラグ
                result.Add("BL,StatusReleaseFlg", .BoolToOnOff(data.IsStatusReleased))     'カウントダウン・ステータス解除フラグ ※非表示の動作は固定
                result.Add("BL,MultiProcFlg", .BoolToOnOff(data.IsMultiProcess))           '起動モード「破壊する」フラグ
                result.Add("BL,AutoWait", .BoolToOnOff(data.IsAutoWait))                   '自動待機
                '設定情報
                result.Add("IN,MyFormSizeX", data.FormWidth.ToString())                    '設定画面横サイズ
                result.Add("IN,MyFormSizeY", data.FormHeight.ToString())                   '設定画面縦サイズ
                result.Add("ST,SelectGroupName", data.SelectedGroupName)                   '選択グループ名
                '各プロセス（AP）ごとの情報
                If isPartial = True Then
                    'ただし、全部ではない場合の1件目は臨時設定のため強制的にデータを格納する
                    result.Add("ST,SettingsGroupName", data.GroupNames(0))                 '保存グループ名
                    ' Group 0 is written here whichever group is selected. Its AreaNames length
                    ' drives the loop, and the other six arrays are read at the same position.
                    If (data.Groups(0).AreaNames IsNot Nothing) Then
                        ' The item index becomes a two-digit suffix, so item 3 is written as
                        ' ST,AreaName03. From item 100 on, PadLeft adds nothing and the suffix has
                        ' three digits, which ImportSettings still parses as an integer.
                        For itemIndex As Integer = 0 To data.Groups(0).AreaNames.Length - 1
                            result.Add("ST,AreaName" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).AreaNames(itemIndex))                    '範囲指定の取扱説明
                            result.Add("ST,ShortCutKey" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).ShortCutKeys(itemIndex))              'ショートカットキー
                            result.Add("ST,SizeX" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).SizesX(itemIndex).ToString())              'サイズ横
                            result.Add("ST,SizeY" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).SizesY(itemIndex).ToString())              'サイズ縦
                            result.Add("ST,PosX" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).PositionsX(itemIndex).ToString())           '位置横
                            result.Add("ST,PosY" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).PositionsY(itemIndex).ToString())           '位置縦
                            result.Add("ST,ProcessName" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(0).ProcessNames(itemIndex))              'プロセス名
                        Next
                    End If
                Else
                    ' selectedIndex comes from ownerForm.GetSelectedGroupIndex. An index outside
                    ' GroupNames throws here, and the Catch then empties the whole dictionary.
                    result.Add("ST,SettingsGroupName", data.GroupNames(selectedIndex))     '保存グループ名
                    If (data.Groups(selectedIndex).AreaNames IsNot Nothing) Then
                        For itemIndex As Integer = 0 To data.Groups(selectedIndex).AreaNames.Length - 1
                            result.Add("ST,AreaName" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).AreaNames(itemIndex))                    '範囲指定の取扱説明
                            result.Add("ST,ShortCutKey" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).ShortCutKeys(itemIndex))              'ショートカットキー
                            result.Add("ST,SizeX" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).SizesX(itemIndex).ToString())              'サイズ横
                            result.Add("ST,SizeY" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).SizesY(itemIndex).ToString())              'サイズ縦
                            result.Add("ST,PosX" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).PositionsX(itemIndex).ToString())           '位置横
                            result.Add("ST,PosY" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).PositionsY(itemIndex).ToString())           '位置縦
                            result.Add("ST,ProcessName" & itemIndex.ToString.PadLeft(2, "0"), data.Groups(selectedIndex).ProcessNames(itemIndex))              'プロセス名
                        Next
                    End If
                End If
                ' ImportSettings raises any icon coordinate below 1 to 1 when it reads these
                ' values back.
                result.Add("IN,IconPointX", data.IconX.ToString)
                result.Add("IN,IconPointY", data.IconY.ToString)

                'シリアル番号/キー
                result.Add("ST,SerialID", data.SerialId)
                ' Serial values are written as they stand, and ImportSettings HTML-decodes both
                ' when reading.
                result.Add("ST,SerialPS", data.SerialPassword)

                ' This is the only key written without a type tag and comma.
                result.Add(CheckKeyName, "99")

            End With

        Catch ex As Exception
            ' Clearing instead of returning Nothing means the caller always receives a dictionary
            ' object, possibly an empty one.
            result.Clear()
        End Try

        Return result

    End Function
    '-------------------------------------------------------------------------------
    ' 機能      : 設定ファイルを読み込んだデータオブジェクトをメンバー変数に反映する
    ' 機能説明  :　読込の場合、バージョンチェックが必要な旨を設定
    '-------------------------------------------------------------------------------
    Friend Function ImportSettings(ByVal values As Dictionary(Of String, String)) As SettingsData

        '変数宣言
        Dim data As SettingsData = New SettingsData
        ' Starts from ApplyDefaultSettings and overwrites each field whose key appears, placing
        ' every group item in group 0. A product-name mismatch, a non-integer item index or value,
        ' or any other exception resets data to the defaults. A bad dictionary therefore yields
        ' plain default settings rather than a mix of read and default values.
        Dim parts(1) As String
        Dim decoded As String
        Dim numericValue As Integer
        Dim halfSpace As String = " "                  '半角
        ' Character code 160 is the no-break space. It and the ordinary space are both removed
        ' from the two product names before they are compared.
        Dim noBreakSpace As String = ChrW(160)
        'version 1.02以前対応
        Dim isOldVersion As Boolean = False
        Try
            '初期化
            ApplyDefaultSettings(data)
            With ownerForm.DialogHelper.Api
                'コレクションに繰り返す
                For Each key In values.Keys
                    ' Keys without a comma, such as CheckKeyName, are skipped. The tag before the
                    ' first comma is never checked; only the second comma-separated part selects
                    ' the field.
                    If (key.IndexOf(",") > -1) Then
                        parts = key.Split(","c)
                        Select Case parts(1)

                            '構造体に対するプロパティ情報
                            Case "Software"
                                ' For example, "My Tool" in the file matches a product named
                                ' "MyTool", because spaces are stripped on both sides. A mismatch
                                ' throws, and the Catch replaces everything read so far with
                                ' defaults.
                                If (values(key).Replace(halfSpace, "").Replace(noBreakSpace, "") <> Application.ProductName.Replace(halfSpace, "").Replace(noBreakSpace, "")) Then
                                    '同一名称ではない
                                    Throw New ApplicationException(ownerForm.Config.GetMessage(306))
                                End If
                            Case "Version"
                                Dim fileVersion As Single = 0
                                Dim appVersion As Single = 0
                                If (String.IsNullOrEmpty(values(key)) = False) Then
                                    ' A file version above the application's only shows the
                                    ' warning from this class's GetMessage, and reading goes on.
                                    fileVersion = ParseVersion(values(key))
                                    appVersion = ParseVersion(Application.ProductVersion)
                                    If (fileVersion > appVersion) Then
                                        '設定ファイルより新しい
                                        ownerForm.DialogHelper.ShowMessage(GetMessage(208), Windows.Forms.MessageBoxIcon.Exclamation)
                                    Else
                                        Select Case fileVersion
                                            ' A file version below 1.02, such as 1.01, sets
                                            ' isOldVersion; versions from 1.02 up need no special
                                            ' handling. The flag affects only keys the loop
                                            ' reaches after the Version key.
                                            Case Is < 1.02F
                                                '前バージョンバージョン
                                                isOldVersion = True
                                            Case Is >= 1.1F
                                            Case Else
                                                '同一バージョン
                                        End Select
                                    End If
                                End If
                            Case "StartUpFlg"
                                ' The flag text is HTML-decoded before OnOffToBool interprets it,
                                ' and the three flags below are read the same way.
                                decoded = System.Net.WebUtility.HtmlDecode(values(key))
                                data.IsStartUp = .OnOffToBool(decoded)
                            Case "StatusReleaseFlg"
                                decoded = System.Net.WebUtility.HtmlDecode(values(key))
                                data.IsStatusReleased = .OnOffToBool(decoded)
                            Case "MultiProcFlg"
                                decoded = System.Net.WebUtility.HtmlDecode(values(key))
                                data.IsMultiProcess = .OnOffToBool(decoded)
                            Case "AutoWait"
                                decoded = System.Net.WebUtility.HtmlDecode(values(key))
                                data.IsAutoWait = .OnOffToBool(decoded)
                            Case "MyFormSizeX"
                                ' The width is taken only when the value is numeric. CInt rounds
                                ' fractional text to even, so "640.5" becomes 640, a value too
                                ' large for Integer throws and resets the import, and anything
                                ' below the owner's minimum width is raised to that minimum.
                                If (String.IsNullOrEmpty(values(key)) = False) Then
                                    If (IsNumeric(values(key)) = True) Then
                                        data.FormWidth = CInt(values(key))
                                        If (data.FormWidth < ownerForm.MinimumSize.Width) Then
                                            data.FormWidth = ownerForm.MinimumSize.Width
                                        End If
                                    End If
                                End If
                            Case "MyFormSizeY"
                                ' The height follows the same rules against the owner's minimum
                                ' height.
                                If (String.IsNullOrEmpty(values(key)) = False) Then
                                    If (IsNumeric(values(key)) = True) Then
                                        data.FormHeight = CInt(values(key))
                                        If (data.FormHeight < ownerForm.MinimumSize.Height) Then
                                            data.FormHeight = ownerForm.MinimumSize.Height
                                        End If
                                    End If
                                End If
                            Case "IconPointX"
                                ' Icon coordinates below 1 are raised to 1, so 0 or -20 both
                                ' become 1. Non-numeric text leaves the position set by
                                ' ApplyDefaultSettings.
                                If (String.IsNullOrEmpty(values(key)) = False) Then
                                    If (IsNumeric(values(key)) = True) Then
                                        data.IconX = CInt(values(key))
                                        If (data.IconX < 1) Then
                                            data.IconX = 1
                                        End If
                                    End If
                                End If
                            Case "IconPointY"
                                If (String.IsNullOrEmpty(values(key)) = False) Then
                                    If (IsNumeric(values(key)) = True) Then
                                        data.IconY = CInt(values(key))
                                        If (data.IconY < 1) Then
                                            data.IconY = 1
                                        End If
                                    End If
                                End If

                            Case "SerialID"
                                ' The serial fields are HTML-decoded, unlike the group names and
                                ' item values, which are stored as read.
                                decoded = System.Net.WebUtility.HtmlDecode(values(key))
                                data.SerialId = decoded
                            Case "SerialPS"
                                decoded = System.Net.WebUtility.HtmlDecode(values(key))
                                data.SerialPassword = decoded

                            Case "SelectGroupName"
                                ' An empty selected-group name falls back to DefaultGroupName. A
                                ' missing key also leaves DefaultGroupName from
                                ' ApplyDefaultSettings.
                                decoded = values(key)
                                If String.IsNullOrEmpty(decoded) Then
                                    decoded = DefaultGroupName
                                End If
                                data.SelectedGroupName = decoded

                            Case "SettingsGroupName"
                                ' The group name always goes to GroupNames(0), the group that
                                ' receives all loaded items.
                                decoded = values(key)
                                If (String.IsNullOrEmpty(decoded)) Then
                                    decoded = DefaultGroupName
                                End If
                                data.GroupNames(0) = decoded

                            Case Else
                                '動的構造情報を辞書から入れる
                                Dim prefixEnd As Integer = 0
                                Dim itemIndex As Integer = 0
                                ' For "AreaName07" the prefix ends at position 8, Substring gives
                                ' "07", and item 7 is set.
                                If parts(1).StartsWith("AreaName") = True Then
                                    prefixEnd = parts(1).IndexOf("AreaName") + "AreaName".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        ReDim Preserve data.Groups(0).AreaNames(itemIndex)
                                        data.Groups(0).AreaNames(itemIndex) = values(key)
                                    Else
                                        ' A suffix that is not an integer aborts the import, and
                                        ' the Catch resets everything to defaults.
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                ElseIf parts(1).StartsWith("ShortCutKey") = True Then
                                    prefixEnd = parts(1).IndexOf("ShortCutKey") + "ShortCutKey".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        ReDim Preserve data.Groups(0).ShortCutKeys(itemIndex)
                                        data.Groups(0).ShortCutKeys(itemIndex) = values(key)
                                    Else
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                ElseIf parts(1).StartsWith("SizeX") = True Then
                                    prefixEnd = parts(1).IndexOf("SizeX") + "SizeX".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        ' Size and position values must be integer text too;
                                        ' "12.5" fails Integer.TryParse and resets the import.
                                        If (Integer.TryParse(values(key), numericValue) = True) Then
                                            ReDim Preserve data.Groups(0).SizesX(itemIndex)
                                            data.Groups(0).SizesX(itemIndex) = numericValue
                                        Else
                                            Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                        End If
                                    Else
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                ElseIf parts(1).StartsWith("SizeY") = True Then
                                    prefixEnd = parts(1).IndexOf("SizeY") + "SizeY".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        If (Integer.TryParse(values(key), numericValue) = True) Then
                                            ReDim Preserve data.Groups(0).SizesY(itemIndex)
                                            data.Groups(0).SizesY(itemIndex) = numericValue
                                        Else
                                            Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                        End If
                                    Else
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                ElseIf parts(1).StartsWith("PosX") = True Then
                                    prefixEnd = parts(1).IndexOf("PosX") + "PosX".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        If (Integer.TryParse(values(key), numericValue) = True) Then
                                            ReDim Preserve data.Groups(0).PositionsX(itemIndex)
                                            data.Groups(0).PositionsX(itemIndex) = numericValue
                                        Else
                                            Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                        End If
                                    Else
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                ElseIf parts(1).StartsWith("PosY") = True Then
                                    prefixEnd = parts(1).IndexOf("PosY") + "PosY".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        If (Integer.TryParse(values(key), numericValue) = True) Then
                                            ReDim Preserve data.Groups(0).PositionsY(itemIndex)
                                            data.Groups(0).PositionsY(itemIndex) = numericValue
                                        Else
                                            Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                        End If
                                    Else
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                ElseIf isOldVersion = True Then
                                    'ヴァージョンがバックヴァージョンに関わらない昔の場合は０でプロセス名を与える
                                    ReDim data.Groups(0).ProcessNames(itemIndex)
                                    ' For files older than 1.02, any key reaching this branch
                                    ' replaces ProcessNames with a one-element array holding an
                                    ' empty string. itemIndex is still 0 here and this ReDim has
                                    ' no Preserve.
                                    data.Groups(0).ProcessNames(itemIndex) = ""
                                Else
                                    ' Keys reaching here are read as ProcessName entries. For
                                    ' "ProcessName05", IndexOf returns 0, the prefix ends at 11,
                                    ' and item 5 is set. For a name without that prefix, IndexOf
                                    ' returns -1 and the start becomes 10, and a name shorter than
                                    ' 10 characters makes Substring throw, which also resets the
                                    ' import.
                                    prefixEnd = parts(1).IndexOf("ProcessName") + "ProcessName".Length()
                                    If Integer.TryParse(parts(1).Substring(prefixEnd), itemIndex) Then
                                        ReDim Preserve data.Groups(0).ProcessNames(itemIndex)
                                        data.Groups(0).ProcessNames(itemIndex) = values(key)
                                    Else
                                        Throw New ApplicationException(parts(1) & ownerForm.Config.GetMessage(307))
                                    End If
                                End If
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            '初期化
            ApplyDefaultSettings(data)
        End Try

        ' After a failure this returns exactly the ApplyDefaultSettings values, the same result as
        ' a dictionary holding only defaults.
        Return data

    End Function
    '-------------------------------------------------------------------------------
    ' 機能      : 文字列から座標を取得
    '-------------------------------------------------------------------------------
    Friend Sub ParsePoint(ByVal text As String, ByRef result As Drawing.Point)
        ' "120, 45" gives Point(120, 45): spaces around each part are trimmed and parts after the
        ' second are ignored. Text without a comma throws IndexOutOfRangeException and non-numeric
        ' parts make CInt throw; nothing here catches either.
        Dim values(1) As String
        values = text.Split(","c)
        result = New Drawing.Point(CInt(values(0).Trim), CInt(values(1).Trim))
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : 文字列からサイズを取得
    '-------------------------------------------------------------------------------
    Friend Sub ParseSize(ByVal text As String, ByRef result As Drawing.Size)
        ' Same parsing as ParsePoint but producing a Size, so "800,600" gives width 800 and height
        ' 600.
        Dim values(1) As String
        values = text.Split(","c)
        result = New Drawing.Size(CInt(values(0).Trim), CInt(values(1).Trim))
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能説明  : version比較用
    '-------------------------------------------------------------------------------
    Friend Function ParseVersion(ByVal version As String) As Single

        Dim result As Single = 0.0
        Dim versionText As String = ""
        Dim partIndex As Integer = 0
        Try
            If (String.IsNullOrEmpty(version) = False) Then
                'ワンウェイバージョン
                For Each part In Split(version, ".")
                    If partIndex > 0 Then
                        versionText &= part
                    ElseIf partIndex = 0 Then
                        versionText = part & "."
                    End If
                    partIndex += 1
                Next
                If Single.TryParse(versionText, result) Then
                Else
                    result = 0.0
                End If
            End If

        Catch ex As Exception
        End Try

        Return result

    End Function
    '-------------------------------------------------------------------------------
    ' 機能      : メッセージ返却
    '-------------------------------------------------------------------------------
    Friend Function GetMessage(ByVal messageId As Integer) As String

        ' The language comes from the current keyboard input language, not the UI culture. A
        ' Japanese input language selects the Japanese texts and any other language selects the
        ' English ones. ID 0 and any ID not listed return an empty string.
        Dim message As String = ""

        Select Case System.Windows.Forms.Application.CurrentInputLanguage.Culture.TwoLetterISOLanguageName
            Case "ja"
                ' IDs 1 and 2 are hints for the position and size adjustment windows. The 100s
                ' describe controls, the 200s and 300s report problems or ask for confirmation,
                ' and 777 is a thank-you.
                Select Case messageId
                    Case 0
                        message = ""
                    Case 1
                        message = "このウィンドウのタイトルバーを" & System.Environment.NewLine & "ドラッグして位置を調整します。" & System.Environment.NewLine & "このウィンドウの「左上隅座標」が" & System.Environment.NewLine & "設定値になります。"
                    Case 2
                        message = "このウィンドウの隅をドラッグして" & System.Environment.NewLine & "ウィンドウの大きさを調整します。" & System.Environment.NewLine & "このウィンドウの「サイズ」が" & System.Environment.NewLine & "設定値になります。"
                    Case 100
                        message = "スタートアップにショートカットを作成し、ログイン時に起動します。"
                    Case 101
                        message = "起動したら実行可能な状態にします。"
                    Case 102
                        message = "設定を追加します。"
                    Case 103
                        message = "位置を調整します。"
                    Case 104
                        message = "大きさを調整します。"
                    Case 105
                        message = "実行に使う割当てキーを設定します。"
                    Case 106
                        message = "この設定を削除します。"
                    Case 107
                        message = "実行時、サイズ変更のみ行う場合は" & System.Environment.NewLine & "このボタンを押します。"
                    Case 108
                        message = "実行時、移動のみ行う場合は" & System.Environment.NewLine & "このボタンを押します。"
                    Case 109
                        message = "10pix単位で四捨五入します。"
                    Case 110
                        message = "設定した内容で機能します。"
                    Case 111
                        message = "変更内容を取消して設定画面を閉じます。"
                    Case 112
                        message = "変更中の内容は破棄して本ソフトを終了します。"
                    Case 113
                        message = "製品登録して制限を解除します。" & System.Environment.NewLine & "登録にはシリアルコードが必要です。"
                    Case 114
                        message = "処理対象のアプリケーションをクリックして指定します。" & System.Environment.NewLine & "[ESC]キーでデフォルトに戻ります。"
                    Case 115
                        message = "設定グループを選択します。"
                    Case 116
                        message = "設定グループを追加します。"
                    Case 117
                        message = "設定グループを削除します。"
                    Case 118
                        message = "設定グループ名を入力してください。"
                    Case 200
                        message = "スタートアップの登録に失敗しました。"
                    Case 201
                        message = "割当キーが未入力です。"
                    Case 202
                        message = "主キーのみでは登録できません。" & System.Environment.NewLine & "修飾キー([Shift]等)と組合わせてください。"
                    Case 203
                        message = "割当キーの登録に失敗しました。"
                    Case 204
                        message = "ヒント：割当キー「なし」の設定は非活性です。"
                    Case 205
                        message = "割当キーが重複しています。"
                    Case 206
                        message = "編集中の設定値をクリアしますか？"
                    Case 207
                        message = "スタートアップの削除に失敗しました。"
                    Case 208
                        message = "使用ソフトウェアのバージョンより新しい設定ファイルです。"
                    Case 209
                        message = "この設定グループを削除します。"
                    Case 210
                        message = "ファイル名に使用できない文字が含まれています。"
                    Case 300
                        message = "設定ファイルの書込みに失敗しました。"
                    Case 301
                        message = "設定ファイルの読込みに失敗しました。"
                    Case 302
                        message = "製品登録にエラーが発生しました。"
                    Case 303
                        message = "追加処理に問題が発生しました。"
                    Case 304
                        message = "制限事項：２つ以上の設定は「登録」をお願いします。"
                    Case 305
                        message = "設定数が上限に達しました。"
                    Case 306
                        message = "異なるソフトウェアの設定ファイルです。"
                    Case 307
                        ' Text 307 begins with a colon. ImportSettings builds its item errors as
                        ' the key name followed by message 307, taken from ownerForm.Config.
                        message = ":無効な配列指定値です。"

                    Case 777
                        message = "ありがとうございます！"

                    Case Else
                        message = ""
                End Select

            Case Else
                ' The English list has the same IDs as the Japanese one. A new message needs an
                ' entry in both branches, or one language returns an empty string for it.
                Select Case messageId
                    Case 0
                        message = ""
                    Case 1
                        message = "Please drag a title-bar." & System.Environment.NewLine & "A position is adjusted."
                    Case 2
                        message = "Please drag a corner." & System.Environment.NewLine & "A size is adjusted."
                    Case 100
                        message = "The short cut is made for the start-up" & System.Environment.NewLine & "The next time starts automatically."
                    Case 101
                        message = "If it starts, it will wait for a command."
                    Case 102
                        message = "A setting is added."
                    Case 103
                        message = "A location is adjusted."
                    Case 104
                        message = "A size is adjusted."
                    Case 105
                        message = "The shortcut key is registered." & System.Environment.NewLine & "Please push a main key while previously pushing the modification key."
                    Case 106
                        message = "A setting is deleted."
                    Case 107
                        message = "It is a button for only to change of size."
                    Case 108
                        message = "It is a button for only to change of location."
                    Case 109
                        message = "It is rounding off of a 10-pixel unit."
                    Case 110
                        message = "OK"
                    Case 111
                        message = "Cancel"
                    Case 112
                        message = "The content under the edit is annulled." & System.Environment.NewLine & "Software is exit."
                    Case 113
                        message = "Restriction is canceled after registering." & System.Environment.NewLine & "A serial code is required."
                    Case 114
                        message = "Click to specify the application to be processed." & System.Environment.NewLine & "Press the [ESC] key to set the default value."
                    Case 115
                        message = "Select a group of settings to use."
                    Case 116
                        message = "Create a new settings group."
                    Case 117
                        message = "Delete current settings group."
                    Case 118
                        message = "Enter a name for the new settings group."
                    Case 200
                        message = "Registration to the start-up failed."
                    Case 201
                        message = "Please input the shortcut key."
                    Case 202
                        message = "A main key alone cannot be registered." & System.Environment.NewLine & "It combines with the modification key."
                    Case 203
                        message = "The registration of the shortcut-key failed."
                    Case 204
                        message = "[hint] A shortcut-key is a trigger."
                    Case 205
                        message = "The shortcut key already exists."
                    Case 206
                        message = "Is the preset value currently edited cleared ?"
                    Case 207
                        message = "Failed to delete the startup."
                    Case 208
                        message = "This is a configuration file newer than the version of this software."
                    Case 209
                        message = "Deleting this group will remove its settings. Proceed ?"
                    Case 210
                        message = "File names cannot contain the following characters:"
                    Case 300
                        message = "Writing the configuration file failed."
                    Case 301
                        message = "Reading the configuration file failed."
                    Case 302
                        message = "Registration of a product has an error."
                    Case 303
                        message = "There is a problem in the addition of a setting."
                    Case 304
                        message = "Restriction: Two or more additions need to be registration."
                    Case 305
                        message = "The count of setting reached the max."
                    Case 306
                        message = "Configuration files for different software."
                    Case 307
                        message = ": Invalid array specification."

                    Case 777
                        message = "Thank you."

                    Case Else
                        message = ""
                End Select
        End Select

        Return message

    End Function

    '-------------------------------------------------------------------------------
    ' 機能      : 外部イベントメソッドをコール
    '-------------------------------------------------------------------------------
    Friend Sub RaiseStartup()
        ' StartupHandler must be assigned first; Invoke on a Nothing delegate throws
        ' NullReferenceException to the caller.
        Me.StartupHandler.Invoke()
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : 外部イベントメソッドをコール
    '-------------------------------------------------------------------------------
    Friend Sub RaiseExit()
        ' Same rule as RaiseStartup, here for ExitHandler, which is also invoked with no
        ' arguments.
        Me.ExitHandler.Invoke()
    End Sub
    '-------------------------------------------------------------------------------
    ' 機能      : 外部イベントメソッドをコール
    '-------------------------------------------------------------------------------
    Friend Sub RaiseBoundsSet()
        ' Both callback arguments are passed as Nothing, and Invoke throws
        ' NullReferenceException if BoundsSetHandler was never assigned.
        Me.BoundsSetHandler.Invoke(Nothing, Nothing)
    End Sub

End Class
