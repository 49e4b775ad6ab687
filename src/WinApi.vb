' Gathers the Win32 and shell entry points the program calls through P/Invoke, together with the
' structures, enums and delegates those calls marshal, plus a few file, shortcut and INI helpers.
' The areas covered are atoms, hotkeys, keyboard hooks, synthetic input, window and monitor
' queries, icon extraction and private profiles. The Declare and DllImport members are shared, but
' the helpers are instance methods, so callers need a WinApi instance, and the INI helpers read
' that instance's IniFileName. ReadIniString and TryWriteIniString pass values through UnEscape
' and Escape, so the symbols ; # = : survive a save and reload. The text and byte writers follow
' one pattern: create the folder, delete the old file unless appending, write, then report success
' as a Boolean instead of throwing.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO

Public Class WinApi

#Region "定数"

    ''' <summary>
    ''' Typed UInt32 so these pass to UInteger parameters without conversion. Several values recur
    ''' in the Integer block below under other names; for example &amp;H100 is KeyDownFlag here and
    ''' KeyDownMessage and SwpNoMoveFlag there.
    ''' </summary>
    Friend Const StandardAccessMask As UInt32 = &HF
    Friend Const MouseMoveMessage As UInt32 = &H200
    Friend Const LeftButtonDownMessage As UInt32 = &H201
    Friend Const LeftButtonUpMessage As UInt32 = &H202
    Friend Const MouseLeaveMessage As UInt32 = &H2A3
    Friend Const ShowRestoreFlag As UInt32 = &H80
    Friend Const KeyDownFlag As UInt32 = &H100
    Friend Const HandleAccessFlag As UInt32 = &H4000
    Friend Const NoFlags As UInt32 = 0
    Friend Const SingleFlag As UInt32 = 1
    Friend Const SystemFlag As UInt32 = &H10

#End Region

    ''' <summary>
    ''' File passed as lpFileName to both profile calls, so set it before the first ReadIniString or
    ''' TryWriteIniString. Windows resolves a bare name without a folder against the Windows
    ''' directory, so a full path keeps the file beside the program's data.
    ''' </summary>
    Friend IniFileName As String = ""

#Region "定数"

    ''' <summary>
    ''' Same kind of table as the block above, but typed Integer to match Integer parameters such as
    ''' ShowWindow's nCmdShow and the hotkey id.
    ''' </summary>
    Friend Const ActivateMessage As Integer = 6
    Friend Const CutMessage As Integer = &H300
    Friend Const CopyMessage As Integer = &H301
    Friend Const PasteMessage As Integer = &H302
    Friend Const ClearMessage As Integer = &H303
    Friend Const UndoMessage As Integer = &H304
    Friend Const HotkeyMessage As Integer = &H312
    Friend Const KeyDownMessage As Integer = &H100
    Friend Const KeyUpMessage As Integer = &H101
    Friend Const HotkeyModAltFlag As Integer = 1
    Friend Const HotkeyModControlFlag As Integer = 2
    Friend Const HotkeyModShiftFlag As Integer = 4
    Friend Const HotkeyModWinFlag As Integer = 8
    Friend Const MinimizedStyleFlag As Integer = &H8000
    Friend Const MaximizedStyleFlag As Integer = &H4000
    Friend Const MonitorDefaultFlag As Integer = &H1000
    Friend Const MonitorPrimaryFlag As Integer = 1
    Friend Const DpiAwarenessFlag As Integer = &H2000
    Friend Const WindowStyleHidden As Integer = 2
    Friend Const WindowStyleActivate As Integer = 4
    Friend Const WindowStyleRestore As Integer = 8
    Friend Const WindowStyleMinimize As Integer = 16
    Friend Const WindowStyleMaximize As Integer = 32
    Friend Const WindowStyleShowNoActivate As Integer = 64
    Friend Const SwpNoZOrderFlag As Integer = &H800
    Friend Const SwpNoSizeFlag As Integer = &H80
    Friend Const SwpNoMoveFlag As Integer = &H100
    Friend Const ShellIconSmallFlag As Integer = 1
    Friend Const ShellIconLargeFlag As Integer = 2
    Friend Const ShellIconOverlayFlag As Integer = 8
    Friend Const ShellIconSelectedFlag As Integer = 4
    Friend Const ImageListSmallIndex As Integer = 4
    Friend Const ImageListExtraLargeIndex As Integer = 12
    Friend Const ImageListLargeIndex As Integer = 5
    Friend Const ImageListJumboIndex As Integer = 9
    Friend Const ImageListSystemIndex As Integer = 11
    Friend Const MouseButtonIndexThree As Integer = 3
    Friend Const ModeOneValue As Integer = 1
    Friend Const ModeZeroValue As Integer = 0
    Friend Const ModeTwoValue As Integer = 2
    Friend Const ModeThirteenValue As Integer = 13
    Friend Const ModeSevenValue As Integer = 7
    Friend Const ModeFourteenValue As Integer = 14
    ''' <summary>
    ''' CreateFile reports failure by returning a handle equal to New IntPtr(InvalidHandleValue),
    ''' not IntPtr.Zero, so compare against that value.
    ''' </summary>
    Friend Const InvalidHandleValue As Integer = -1
    Friend Const ModeTenValue As Integer = 10
    Friend Const ModeSixValue As Integer = 6

#End Region

    ''' <summary>
    ''' Starts as Nothing, so check it before indexing or reading Length.
    ''' </summary>
    Friend WindowHandles As IntPtr()

#Region "インデックス"

    ''' <summary>
    ''' Plain 0 to 11 index names. AxisCode further down reuses IndexZero through IndexNine as enum
    ''' members, so the enum form must always be qualified as AxisCode.IndexZero and so on.
    ''' </summary>
    Friend Const IndexZero As Integer = 0
    Friend Const IndexOne As Integer = 1
    Friend Const IndexTwo As Integer = 2
    Friend Const IndexThree As Integer = 3
    Friend Const IndexFour As Integer = 4
    Friend Const IndexFive As Integer = 5
    Friend Const IndexSix As Integer = 6
    Friend Const IndexSeven As Integer = 7
    Friend Const IndexEight As Integer = 8
    Friend Const IndexNine As Integer = 9
    Friend Const IndexTen As Integer = 10
    Friend Const IndexEleven As Integer = 11

#End Region

#Region "DLL インポート"

    ''' <summary>
    ''' A Declare without Auto marshals strings as ANSI, which matches the A-suffixed entry point.
    ''' Atoms are 16-bit values, hence Short.
    ''' </summary>
    Friend Declare Function GlobalAddAtomA Lib "kernel32" (ByVal lpString As String) As Short

    ''' <summary>
    ''' Returns zero when the deletion succeeds, so a non-zero result signals failure.
    ''' </summary>
    Friend Declare Function GlobalDeleteAtom Lib "kernel32" (ByVal nAtom As Short) As Short

    ''' <summary>
    ''' Returns zero when no atom exists for the string, so it can test for an atom without raising
    ''' that atom's reference count as GlobalAddAtomA would.
    ''' </summary>
    Friend Declare Function GlobalFindAtom Lib "kernel32" (ByVal lpString As String) As Short

    ''' <summary>
    ''' Copies at most nSize characters into lpBaseName, so nSize must not exceed the
    ''' StringBuilder's capacity. Returns the number copied, or zero on failure.
    ''' </summary>
    <DllImport("psapi.dll")>
    Friend Shared Function GetModuleFileNameEx(ByVal hProcess As IntPtr, ByVal hModule As IntPtr, ByVal lpBaseName As StringBuilder, ByVal nSize As UInteger) As UInteger
    End Function

    ''' <summary>
    ''' Keys values coincide with virtual-key codes, so a Keys member goes straight through. A
    ''' negative result means the high bit is set, that is, the key is down at the moment of the
    ''' call.
    ''' </summary>
    <DllImport("user32.dll")>
    Friend Shared Function GetAsyncKeyState(ByVal vKey As Keys) As Short
    End Function

    ''' <summary>
    ''' Each handle from CreateFile should be closed exactly once after its last WriteFile.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' System.Drawing.Point is two Integers, the same layout as the native point, so it can be
    ''' filled by reference. Coordinates are in screen space.
    ''' </summary>
    <DllImport("user32.dll")>
    Friend Shared Function GetCursorPos(ByRef lpPoint As Point) As Boolean
    End Function

    Friend Declare Function SetCursorPos Lib "user32" (ByVal X As Integer, ByVal Y As Integer) As Boolean

    Friend Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

    ''' <summary>
    ''' Returns at once instead of waiting. It gives True only when a message within the filter
    ''' range was found, and wRemoveMsg decides whether that message stays in the queue.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function PeekMessage(ByRef lpMsg As NativeMessage, ByVal hWnd As IntPtr, ByVal wMsgFilterMin As UInteger, ByVal wMsgFilterMax As UInteger, ByVal wRemoveMsg As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' dwDesiredAccess takes AccessRightFlags values. On failure it returns the InvalidHandleValue
    ''' handle, and the handle must be released with CloseHandle.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As UInteger, ByVal dwShareMode As UInteger, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As UInteger, ByVal dwFlagsAndAttributes As UInteger, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' lpNumberOfBytesWritten can come back smaller than requested. Passing IntPtr.Zero for
    ''' lpOverlapped makes the write synchronous.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function WriteFile(ByVal hFile As IntPtr, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToWrite As UInteger, ByRef lpNumberOfBytesWritten As UInteger, ByVal lpOverlapped As IntPtr) As Boolean
    End Function

#Region "アイコンPICTUREBOXへ格納"

    ''' <summary>
    ''' Each returned icon handle belongs to the caller and must be freed with DestroyIcon.
    ''' </summary>
    Friend Declare Auto Function ExtractIcon Lib "shell32.dll" (
        ByVal hInst As IntPtr, ByVal lpszExeFileName As String,
        ByVal nIconIndex As Int32
        ) As IntPtr

    ''' <summary>
    ''' phiconLarge and phiconSmall are single ByRef handles, so only one icon per size can come
    ''' back. Keep nIcons at 1, and destroy both returned handles.
    ''' </summary>
    Friend Declare Auto Function ExtractIconEx Lib "shell32.dll" (
        ByVal lpszFile As String,
        ByVal nIconIndex As UInteger,
        ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, ByVal nIcons As UInteger) As UInteger

    ''' <summary>
    ''' Frees a handle obtained from ExtractIcon, ExtractIconEx, SHGetFileInfo or
    ''' IImageList.GetIcon. Using the handle afterwards is invalid.
    ''' </summary>
    Friend Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal handle As IntPtr) As Boolean

    ''' <summary>
    ''' ファイル情報取得
    ''' </summary>
    ''' <param name="pszPath"></param>
    ''' <param name="dwFileAttributes"></param>
    ''' <param name="psfi"></param>
    ''' <param name="cbFileInfo"></param>
    ''' <param name="uFlags"></param>
    ''' <returns></returns>
    Friend Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String,
    ByVal dwFileAttributes As Integer,
    ByRef psfi As ShellFileInfo,
    ByVal cbFileInfo As UInteger,
    ByVal uFlags As UInteger) As IntPtr

    ''' <summary>
    ''' 更に大きなサイズのイメージリストを取得
    ''' </summary>
    ''' <param name="iImageList"></param>
    ''' <param name="riid"></param>
    ''' <param name="ppv"></param>
    ''' <returns></returns>
    Friend Declare Auto Function SHGetImageList Lib "shell32.dll" (ByVal iImageList As Int32, ByRef riid As Guid, ByRef ppv As IImageList) As Int32

#End Region

#Region "INIファイル"

    ''' <summary>
    ''' ANSI entry point with LPStr marshalling. It returns the number of characters copied, without
    ''' the terminator. When the key is missing, it copies lpDefault into the buffer instead.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (
                                                <MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String,
                                                <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String,
                                                <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String,
                                                <MarshalAs(UnmanagedType.LPStr)> ByVal lpReturnedString As StringBuilder,
                                                ByVal nSize As UInteger,
                                                <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As UInteger

    ''' <summary>
    ''' A Nothing lpString deletes the key, and a Nothing lpKeyName deletes the whole section. A
    ''' non-zero return means success.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (
                                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String,
                                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String,
                                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String,
                                            <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

#End Region

#Region "ホットキー・入力"

    ''' <summary>
    ''' WM_HOTKEY messages for this combination are posted to hWnd. The id must be unique per
    ''' window, and the call returns False if the combination is already registered elsewhere.
    ''' </summary>
    Friend Declare Function RegisterHotKey Lib "user32" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As UInteger, ByVal vk As UInteger) As Boolean

    ''' <summary>
    ''' Must be called with the same hWnd and id used in RegisterHotKey. Otherwise the combination
    ''' stays reserved until the window is destroyed.
    ''' </summary>
    Friend Declare Function UnregisterHotKey Lib "user32" (ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean

    ''' <summary>
    ''' cbSize must be the marshalled size of one InputEvent, Marshal.SizeOf(GetType(InputEvent)).
    ''' The return value is how many events were inserted, so any value below nInputs means some
    ''' were blocked.
    ''' </summary>
    Friend Declare Function SendInput Lib "user32" (ByVal nInputs As Integer, ByVal pInputs As InputEvent(), ByVal cbSize As Integer) As UInteger

    Friend Declare Function GetMessageExtraInfo Lib "user32" () As IntPtr

    ''' <summary>
    ''' Returns the hook handle as an Integer, or zero on failure. The HookProc delegate must stay
    ''' referenced in managed code for as long as the hook is installed, because the runtime can
    ''' collect a delegate that only native code holds.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function SetWindowsHookEx(ByVal idHook As Integer, ByVal lpfn As HookProc, ByVal hMod As IntPtr, ByVal dwThreadId As Integer) As Integer
    End Function

    ''' <summary>
    ''' Passing Nothing returns the handle of the running executable, which is what a low-level hook
    ''' needs for hMod.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetModuleHandle(ByVal lpModuleName As String) As IntPtr
    End Function

    ''' <summary>
    ''' A hook procedure that does not swallow an event should return this call's result so later
    ''' hooks still see the event.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function CallNextHookEx(ByVal idHook As Integer, ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Takes the Integer handle returned by SetWindowsHookEx. After this returns True, the HookProc
    ''' delegate may be released.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function UnhookWindowsHookEx(ByVal idHook As Integer) As Boolean
    End Function

#End Region

#Region "ウィンドウ制御"

    ''' <summary>
    ''' Calls lpEnumFunc once per top-level window until it returns False, and lParam is handed to
    ''' every call unchanged.
    ''' </summary>
    Friend Declare Function EnumWindows Lib "user32" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' lpwndpl.length must be set to the structure's marshalled size before the call.
    ''' </summary>
    Friend Declare Function GetWindowPlacement Lib "user32" (ByVal hWnd As IntPtr, ByRef lpwndpl As WindowPlacement) As Boolean

    ''' <summary>
    ''' Only affects windows attached to the calling thread's message queue. For windows of other
    ''' processes, SetForegroundWindow is the relevant call.
    ''' </summary>
    Friend Declare Function SetActiveWindow Lib "user32" (ByVal hWnd As IntPtr) As IntPtr

    Friend Declare Function IsIconic Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Friend Declare Function IsWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Friend Declare Function IsWindowEnabled Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Friend Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Friend Declare Function IsZoomed Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    ''' <summary>
    ''' 指定ウィンドウの座標を取得
    ''' </summary>
    ''' <param name="hWnd">座標を取得するウィンドウのウィンドウハンドル</param>
    ''' <param name="lpRect">座標を取得する変数</param>
    ''' <returns>成否</returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As BoundsRect) As Boolean
    End Function

    ''' <summary>指定ウィンドウが属するプロセスのIDを取得</summary>
    ''' <param name="hWnd">[in]プロセスのIDを取得するウィンドウのウィンドウハンドル</param>
    ''' <param name="lpdwProcessId">[out]プロセスのIDが格納される変数</param>
    ''' <returns>スレッドの識別子が返される</returns>
    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)>
    Friend Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As UInteger
    End Function

    ''' <summary>
    ''' ウィンドウを表示する
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="nCmdShow"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Takes width and height, not right and bottom. For a BoundsRect r, pass r.Right - r.Left and
    ''' r.Bottom - r.Top.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer,
        ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Can return IntPtr.Zero while focus is changing, so check the result before using it as a
    ''' window.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetForegroundWindow() As IntPtr
    End Function

    ''' <summary>
    ''' ウィンドウをアクティブにする
    ''' </summary>
    ''' <param name="hWnd">アクティブにするウィンドウのハンドル</param>
    ''' <returns>成否</returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

#End Region

#Region "ウィンドウ情報取得"

    ''' <summary>
    ''' ウィンドウ情報
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="pwi"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetWindowInfo(ByVal hWnd As IntPtr, ByRef pwi As WindowInfo) As Boolean
    End Function

    ''' <summary>
    ''' クラス名取得
    ''' </summary>
    ''' <param name="hWnd"></param>
    ''' <param name="lpClassName"></param>
    ''' <param name="nMaxCount"></param>
    ''' <returns></returns>
    ''' <remarks>クラス名とは、ウィンドウの区別に使用されます。</remarks>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetClassName(ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

#End Region

#Region "Metrics"

    ''' <summary>
    ''' モニターを取得
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="dwFlags"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function MonitorFromPoint(ByVal pt As Point, ByVal dwFlags As Int64) As IntPtr
    End Function

    ''' <summary>
    ''' モニターを取得（ウィンドウから）
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <param name="dwFlags"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function MonitorFromWindow(ByVal hwnd As IntPtr, ByVal dwFlags As Int64) As IntPtr
    End Function

    ''' <summary>
    ''' モニターの DPI 情報を取得
    ''' </summary>
    ''' <param name="hmonitor">DPI 情報が要求されているモニターのハンドル。</param>
    ''' <param name="dpiType">DPI 値の種類。</param>
    ''' <param name="dpiX">モニターの水平DPI</param>
    ''' <param name="dpiY">モニターの垂直DPI</param>
    ''' <returns>成功した場合 S_OK</returns>
    <DllImport("shcore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetDpiForMonitor(ByVal hmonitor As IntPtr, ByVal dpiType As Integer, ByRef dpiX As UInteger, ByRef dpiY As UInteger) As Integer
    End Function

    ''' <summary>
    ''' プロセスのデフォルト DPI スケーリング動作を設定します。
    ''' </summary>
    ''' <param name="value">PROCESS_DPI_AWARENESS の値</param>
    ''' <returns>成功した場合 S_OK</returns>
    <DllImport("shcore.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function SetProcessDpiAwareness(ByVal value As Integer) As Integer
    End Function

    ''' <summary>
    ''' モニタ情報取得
    ''' </summary>
    ''' <param name="hMonitor"></param>
    ''' <param name="lpmi"></param>
    ''' <returns></returns>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)>
    Friend Shared Function GetMonitorInfo(ByVal hMonitor As IntPtr, ByRef lpmi As MonitorInfo) As Boolean
    End Function

#End Region

#End Region

    ''' <summary>
    ''' テキストファイルを読み込み
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="result"></param>
    ''' <returns></returns>
    Friend Function TryReadTextFile(ByVal path As String, ByRef result As String) As Boolean

        ' Reads the whole file as text. If the file is missing or any read error occurs, it
        ' returns False, and result keeps whatever the caller passed in.
        Dim ret_bool = False
        '読み込み
        Try
            If (File.Exists(path)) Then
                ' UTF-8 is the fallback. A byte order mark at the start of the file still selects
                ' its encoding, because StreamReader detects BOMs by default.
                Using sr As StreamReader = New StreamReader(path, System.Text.Encoding.UTF8)
                    result = sr.ReadToEnd()
                End Using
                ret_bool = True
            End If
        Catch ex As Exception
            ' Any failure, such as a locked file or access denial, becomes False rather than an
            ' exception.
            ret_bool = False
        End Try
        Return ret_bool

    End Function

    ''' <summary>
    ''' ファイル保存
    ''' </summary>
    ''' <param name="path"></param>
    ''' <param name="body"></param>
    ''' <returns></returns>
    Friend Function TryWriteTextFile(ByVal path As String, ByVal body As String, Optional ByVal append As Boolean = False) As Boolean

        ' Writes body as UTF-8 bytes (Encoding.UTF8.GetBytes adds no BOM), either replacing the
        ' file or appending to it. Any exception, including a Nothing body, ends in a False
        ' return.
        Dim ret_bool = False

        Try
            'フォルダがなければ作成する
            If (Not Directory.Exists(System.IO.Path.GetDirectoryName(path))) Then
                ' CreateDirectory also creates every missing parent folder, so deep paths work in
                ' one call.
                Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
            End If

            If (Not append) Then
                ' OpenOrCreate does not truncate an existing file. Without this delete, writing
                ' "bye" over "hello world" would leave "byelo world". File.Delete does nothing
                ' when the file is absent.
                File.Delete(path)
            End If

            '文字列をバイト型配列に変換
            Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(body)

            '書き込むファイルが既に存在している場合は、上書きする（追記では末尾に書き足す）
            Using fs As FileStream = New FileStream(path, If(append, FileMode.Append, FileMode.OpenOrCreate), FileAccess.Write, FileShare.Write)

                'バイト型配列を書き込む
                fs.Write(data, 0, data.Length)

            End Using

            ' Set only after the stream has been disposed, so True means the bytes were handed to
            ' the file system.
            ret_bool = True

        Catch ex As Exception
            ret_bool = False
        End Try
        Return ret_bool

    End Function

    ''' <summary>
    ''' Same folder, delete and write sequence as TryWriteTextFile, but it writes body unchanged
    ''' with no encoding step. A Nothing body fails at body.Length inside the Try and returns False.
    ''' </summary>
    Friend Function TryWriteBytesFile(ByVal path As String, ByVal body As Byte(), Optional ByVal append As Boolean = False) As Boolean

        Dim ret_bool = False
        Try
            'フォルダがなければ作成する
            If (Not Directory.Exists(System.IO.Path.GetDirectoryName(path))) Then
                Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
            End If

            If (Not append) Then
                File.Delete(path)
            End If

            '書き込むファイルが既に存在している場合は、上書きする（追記では末尾に書き足す）
            Using fs As FileStream = New FileStream(path, If(append, FileMode.Append, FileMode.OpenOrCreate), FileAccess.Write, FileShare.Write)

                'バイト型配列を書き込む
                fs.Write(body, 0, body.Length)

            End Using

            ret_bool = True

        Catch ex As Exception
            ret_bool = False
        End Try
        Return ret_bool
    End Function

    ''' <summary>
    ''' デスクトップにショートカット作成
    ''' </summary>
    ''' <param name="shortcutName"></param>
    ''' <param name="link_path"></param>
    ''' <param name="arg"></param>
    ''' <returns></returns>
    Friend Function TryCreateShortcut(ByVal shortcutName As String, ByVal link_path As String, Optional ByVal arg As String = "") As Boolean
        ' Builds link_path, a separator, shortcutName and ".lnk", so "Links" and "Tool" give
        ' Links\Tool.lnk. The shortcut starts the running executable with arg, in its startup
        ' folder. Any COM or file error returns False.
        Dim targetPath As String = Application.ExecutablePath
        Dim shell As New IWshRuntimeLibrary.IWshShell_Class()

        Dim ret_bool = False

        Try
            ' Removes an older shortcut at the same path first, so the saved file carries only the
            ' properties set below.
            File.Delete(link_path & System.IO.Path.DirectorySeparatorChar & shortcutName & ".lnk")
            'ショートカットの作成
            Dim shortcut As IWshRuntimeLibrary.IWshShortcut
            shortcut = CType(shell.CreateShortcut(
                link_path & System.IO.Path.DirectorySeparatorChar & shortcutName & ".lnk"),
                IWshRuntimeLibrary.IWshShortcut)

            'ショートカットのプロパティを設定
            shortcut.TargetPath = targetPath
            shortcut.Arguments = arg
            shortcut.WorkingDirectory = Application.StartupPath
            shortcut.Hotkey = ""
            shortcut.WindowStyle = 1
            shortcut.Description = Application.ProductName
            ' The ",0" suffix selects the icon at index 0 in the executable.
            shortcut.IconLocation = Application.ExecutablePath & ",0"

            'ショートカットを保存
            shortcut.Save()

            'COMオブジェクトを解放 (a stand-in object is not COM, and Mono refuses to release it)
            If Marshal.IsComObject(shortcut) Then Marshal.ReleaseComObject(shortcut)
            ' Reached only after Save, so True means the .lnk file was written.
            ret_bool = True
        Catch ex As Exception
            ret_bool = False
        End Try

        Return ret_bool
    End Function

    ''' <summary>
    ''' ショートカットファイルのターゲットパス取得
    ''' </summary>
    ''' <param name="lnkPath"></param>
    ''' <returns></returns>
    ''' <remarks>絶対パスでない場合は空文字</remarks>
    Friend Function GetShortcutTarget(ByVal lnkPath As String) As String

        ' Opens an existing .lnk through the WSH shell object and returns its stored target. Shell
        ' errors are not caught here and propagate to the caller.
        Dim shell As New IWshRuntimeLibrary.IWshShell_Class()

        '絶対パスでなければ空文字
        If Not System.IO.Path.IsPathRooted(lnkPath) Then
            ' Exits before any COM object is touched, so relative paths never reach the shell.
            Return ""
        End If

        Dim shortcut As IWshRuntimeLibrary.IWshShortcut_Class

        ' On an existing file, CreateShortcut loads the stored properties rather than creating
        ' anything. Nothing is written because Save is never called.
        shortcut = CType(shell.CreateShortcut(lnkPath),
            IWshRuntimeLibrary.IWshShortcut_Class)

        Return shortcut.TargetPath

    End Function

#Region "INIファイル読み書き"

    ''' <summary>
    ''' プロファイルを読み込む
    ''' :ini
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <param name="def_val"></param>
    ''' <returns></returns>
    Friend Function ReadIniString(ByVal section As String, ByVal profile As String, ByVal def_val As String) As String

        ' Looks up section and key in IniFileName and returns the value unescaped. It falls back
        ' to def_val when the call returns no characters or throws.
        Try
            ' Values longer than the buffer are cut to fit. The Windows call truncates silently
            ' instead of failing.
            Dim 取得文字列 As New StringBuilder(1024)

            ' Passing Capacity - 1 (1023) as nSize leaves room for the terminating null inside the
            ' 1024-character buffer.
            Dim ret As UInteger = GetPrivateProfileString(
                section, profile, def_val, 取得文字列, 取得文字列.Capacity - 1, IniFileName)
            If ret > 0 Then
                ' For a missing key with a non-empty def_val, the API has copied def_val into the
                ' buffer. That text is also run through UnEscape.
                Return UnEscape(取得文字列.ToString())
            Else
                Return def_val
            End If
        Catch
            Return def_val
        End Try
    End Function

    ''' <summary>
    ''' プロファイルを書き込む
    ''' :ini項目保存
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <param name="val"></param>
    ''' <returns></returns>
    Friend Function TryWriteIniString(ByVal section As String, ByVal profile As String, ByVal val As String) As Boolean

        ' Escapes and stores a value under section and key. It returns True only when
        ' WritePrivateProfileString reports success, and False on any exception.
        Try
            Dim 書き込む値 As String
            ' Nothing and empty values are both sent as Nothing, which deletes the key. A later
            ' ReadIniString for that key then returns its def_val.
            If Not String.IsNullOrEmpty(val) Then
                書き込む値 = Escape(val)
            Else
                書き込む値 = Nothing
            End If
            Dim ret As Integer = WritePrivateProfileString(section, profile, 書き込む値, IniFileName)
            Return (ret > 0)
        Catch
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Prefixes each of ; # = : with a backslash so the INI parser cannot read them as comment or
    ''' separator characters. For example, "a=b;c" becomes "a\=b\;c".
    ''' </summary>
    Private Function Escape(ByVal Text As String) As String
        Dim Symbol As String = ";#=:" '←エスケープ対象の記号
        Dim New_Text As String = Text
        Dim Cut_Text As String
        Try
            For i As Integer = 0 To Symbol.Length - 1
                Cut_Text = Symbol.Substring(i, 1)
                ' Symbols are processed in the order ; # = :. Each pass only adds backslashes in
                ' front of its own symbol, so the order does not change the result.
                New_Text = New_Text.Replace(Cut_Text, "\" & Cut_Text)
            Next
            Escape = New_Text
        Catch ex As Exception
            Escape = ""
        End Try
    End Function

    ''' <summary>
    ''' Reverses Escape by turning each backslash-symbol pair back into the bare symbol, so
    ''' "a\=b\;c" becomes "a=b;c". Backslashes before any other character are left alone.
    ''' </summary>
    Private Function UnEscape(ByVal Text As String) As String
        Dim Symbol As String = ";#=:"        '←エスケープ対象の記号
        Dim New_Text As String = Text
        Try
            For i As Integer = 0 To Symbol.Length - 1
                Dim Cut_Text As String = Symbol.Substring(i, 1)
                New_Text = New_Text.Replace("\" & Cut_Text, Cut_Text)
            Next
            UnEscape = New_Text
        Catch ex As Exception
            UnEscape = ""
        End Try
    End Function

    ''' <summary>
    ''' ON,OFFの変換
    ''' </summary>
    ''' <param name="b"></param>
    ''' <returns></returns>
    Friend Function BoolToOnOff(ByVal b As Boolean) As String
        ' Produces the two strings that OnOffToBool accepts, so a Boolean stored this way
        ' round-trips.
        Dim result As String = ""
        If (b) Then result = "ON" Else result = "OFF"

        Return result
    End Function

    ''' <summary>
    ''' Nothing or empty input gives False. Only a string that compares equal to "ON" gives True.
    ''' </summary>
    Friend Function OnOffToBool(ByVal ONOFF As String) As Boolean
        Dim ret As Boolean = False

        If (String.IsNullOrEmpty(ONOFF) = False) Then
            If ONOFF = "ON" Then
                ret = True
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' 指定桁での丸め処理
    ''' </summary>
    ''' <param name="num1"></param>
    ''' <param name="n"></param>
    ''' <returns></returns>
    Friend Function RoundToPrecision(ByVal num1 As Integer, ByVal n As Integer) As Integer

        ' Divides by 10^n, rounds halves away from zero, then multiplies back. For num1=1234 and
        ' n=2, 12.34 rounds to 12, giving 1200. For num1=15 and n=1, 1.5 rounds to 2, giving 20,
        ' and -15 gives -20.
        Dim reNum As Integer = CInt((Math.Round(num1 / (10 ^ n), 0, MidpointRounding.AwayFromZero)) * 10 ^ n)

        Return reNum

    End Function

#Region "構造体・列挙型"

    ''' <summary>
    ''' Bit flags combined with Or in KeyboardInputData.dwFlags. KeyUp Or ExtendedKey gives 3, the
    ''' release of an extended key.
    ''' </summary>
    Friend Enum KeyEventFlags As UInteger
        KeyDown = 0
        Unicode = 4
        ExtendedKey = 1
        KeyUp = 2
    End Enum

    ''' <summary>
    ''' Field order and widths follow the native keyboard input record, so SendInput reads it
    ''' correctly inside InputUnion. dwExtraInfo is pointer-sized.
    ''' </summary>
    Friend Structure KeyboardInputData
        Dim wVk As UShort
        Dim wScan As UShort
        Dim dwFlags As UInteger
        Dim time As UInteger
        Dim dwExtraInfo As UIntPtr
    End Structure

    ''' <summary>
    ''' cbSize must be set to the structure's marshalled size before GetMonitorInfo. rcMonitor
    ''' covers the whole display, while rcWork excludes areas such as the taskbar.
    ''' </summary>
    Friend Structure MonitorInfo
        Public cbSize As UInteger
        Public rcMonitor As BoundsRect
        Public rcWork As BoundsRect
        Public dwFlags As UInteger
    End Structure

    ''' <summary>
    ''' Values passed to SetProcessDpiAwareness. That call must be made before any window is
    ''' created, or the process awareness is already fixed.
    ''' </summary>
    Friend Enum DpiAwareness As UInteger
        ProcessDpiUnaware = 0
        ProcessSystemDpiAware = 1
        ProcessPerMonitorDpiAware = 2
    End Enum

    ''' <summary>
    ''' Constants grouped in a structure purely as a namespace; the structure has no instance
    ''' fields.
    ''' </summary>
    Friend Structure WindowFlagValues
        Public Const None As UInteger = 0
        Public Const Bit0 As UInteger = &H1
        Public Const Bit1 As UInteger = &H2
        Public Const Bit2 As UInteger = &H4
        Public Const Bit4 As UInteger = &H10
        Public Const Bit5 As UInteger = &H20
        Public Const Bit6 As UInteger = &H40
        Public Const Mask0F00 As UInteger = &HF00
        Public Const Bit12 As UInteger = &H1000
        Public Const Bit13 As UInteger = &H2000
        Public Const Bit14 As UInteger = &H4000
    End Structure

    ''' <summary>
    ''' Enum form of IndexZero through IndexNine. The values equal the same-named class constants.
    ''' </summary>
    Friend Enum AxisCode As Integer
        IndexZero = 0
        IndexOne = 1
        IndexTwo = 2
        IndexThree = 3
        IndexFour = 4
        IndexFive = 5
        IndexSix = 6
        IndexSeven = 7
        IndexEight = 8
        IndexNine = 9
    End Enum

    ''' <summary>
    ''' cbSize must be set to the structure's marshalled size before GetWindowInfo fills the rest.
    ''' </summary>
    Friend Structure WindowInfo
        Public cbSize As UInteger
        Public rcWindow As Rectangle
        Public rcClient As Rectangle
        Public dwStyle As UInteger
        Public dwExStyle As UInteger
        Public dwWindowStatus As UInteger
        Public cxWindowBorders As UInteger
        Public cyWindowBorders As UInteger
        Public atomWindowType As Short
        Public wCreatorVersion As UShort
    End Structure

    ''' <summary>
    ''' Its ShowRestoreFlag has the same value, &amp;H80, as the class-level UInt32 constant of that
    ''' name.
    ''' </summary>
    Friend Enum WindowClassStyle As UInteger
        Flag0020 = &H20
        Flag4000 = &H4000
        Flag0002 = &H2
        ShowRestoreFlag = &H80
        Flag1000 = &H1000
        Flag0001 = &H1
        Flag0004 = &H4
        Flag0100 = &H100
    End Enum

    ''' <summary>
    ''' Mirrors the native message record so PeekMessage can fill it by reference. pt holds the
    ''' cursor position at the time the message was posted.
    ''' </summary>
    Friend Structure NativeMessage
        Public hWnd As IntPtr
        Public message As UInteger
        Public wParam As IntPtr
        Public lParam As IntPtr
        Public time As UInteger
        Public pt As Point
    End Structure

    ''' <summary>
    ''' Constants grouped in a structure as a namespace; it has no instance fields.
    ''' </summary>
    Friend Structure LayoutFlags
        Public Const FlagTwo As Integer = 2
        Public Const FlagFour As Integer = 4
    End Structure

    ''' <summary>
    ''' Values 0 to 2, matching the low nCmdShow values accepted by ShowWindow.
    ''' </summary>
    Friend Enum ShowState As Integer
        Hide = 0
        ShowNormal = 1
        ShowMinimized = 2
    End Enum

    ''' <summary>
    ''' Byte-sized key and scan codes; flags reuses the ShellFileFlags type.
    ''' </summary>
    Friend Structure KeyEventInfo
        Public keyCode As Byte
        Public scanCode As Byte
        Public flags As ShellFileFlags
    End Structure

    ''' <summary>
    ''' CharSet.Auto here must agree with the Auto SHGetFileInfo declaration so both sides use the
    ''' same character width. cbFileInfo should be Marshal.SizeOf of this structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Friend Structure ShellFileInfo
        Dim hIcon As IntPtr
        Dim iIcon As Int32
        Dim dwAttributes As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Pidl and PidlFlag share &amp;H8, so ToString on that value may print either name.
    ''' </summary>
    Friend Enum ShellFileFlags As UInteger
        Icon = &H100
        TypeName = &H400
        Pidl = &H8
        ShellIconSize = &H4
        IconLocation = &H1000
        OpenIcon = &H2
        SmallIcon = &H1
        SysIconIndex = &H4000
        DisplayName = &H200
        Attributes = &H800
        PidlFlag = &H8
        UseFileAttributes = &H10
        ExeType = &H2000
        LinkOverlay = &H8000
    End Enum

    ''' <summary>
    ''' Backed by Long, so a cast to Integer is needed where an Integer is expected.
    ''' </summary>
    Friend Enum HookState As Long
        Idle = 0
        Running = 1
        Stopped = 2
    End Enum

    ''' <summary>
    ''' Members are declared out of numeric order, but only their values matter when casting.
    ''' </summary>
    Friend Enum PowerState As UInteger
        StateTwo = 2
        StateOne = 1
        StateFour = 4
        StateThree = 3
        StateFive = 5
    End Enum

    ''' <summary>
    ''' ウィンドウ列挙のコールバック
    ''' </summary>
    ''' <param name="hwnd"></param>
    ''' <param name="lParam"></param>
    ''' <returns></returns>
    Friend Delegate Function EnumWindowsProc(ByVal hwnd As IntPtr, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' Values are Windows virtual-key codes, sized UShort to drop straight into
    ''' KeyboardInputData.wVk.
    ''' </summary>
    Friend Enum KeyCode As UShort
        VK_LBUTTON = 1
        VK_RBUTTON = 2
        VK_CANCEL = 3
        VK_MBUTTON = 4
        VK_BACK = 8 'BackSpace
        VK_TAB = 9 'Tab
        VK_CLEAR = 12
        VK_RETURN = 13     ' Enter
        VK_SHIFT = 16      ' Shift
        VK_LSHIFT = 160
        VK_RSHIFT = 161
        VK_CONTROL = 17    ' Ctrl
        VK_LCONTROL = 162
        VK_RCONTROL = 163
        VK_MENU = 18       ' Alt
        VK_LMENU = 164
        VK_RMENU = 165
        VK_PAUSE = 19 'Pause
        VK_CAPITAL = 20
        VK_ESCAPE = 27     ' ESC
        VK_SPACE = 32      ' Space
        VK_PRIOR = 33
        VK_NEXT = 34
        VK_END = 35
        VK_HOME = 36
        VK_LEFT = 37       ' ←
        VK_UP = 38         ' ↑
        VK_RIGHT = 39      ' →
        VK_DOWN = 40       ' ↓
        VK_SELECT = 41
        VK_PRINT = 42
        VK_EXECUTE = 43
        VK_SNAPSHOT = 44
        VK_INSERT = 45        ' Ins
        VK_DELETE = 46        ' Del
        VK_HELP = 47
        VK_0 = 48       ' Key "0"
        VK_1 = 49
        VK_2 = 50
        VK_3 = 51
        VK_4 = 52
        VK_5 = 53
        VK_6 = 54
        VK_7 = 55
        VK_8 = 56
        VK_9 = 57
        VK_A = 65       ' Key "A"
        VK_B = 66
        VK_C = 67
        VK_D = 68
        VK_E = 69
        VK_F = 70
        VK_G = 71
        VK_H = 72
        VK_I = 73
        VK_J = 74
        VK_K = 75
        VK_L = 76
        VK_M = 77
        VK_N = 78
        VK_O = 79
        VK_P = 80
        VK_Q = 81
        VK_R = 82
        VK_S = 83
        VK_T = 84
        VK_U = 85
        VK_V = 86
        VK_W = 87
        VK_X = 88
        VK_Y = 89
        VK_Z = 90
        VK_LWIN = 91
        VK_RWIN = 92
        VK_APPS = 93
        VK_OEM_1 = 186 ': ;
        VK_OEM_2 = 191 '/ ?
        VK_OEM_3 = 192 '@ ＠
        VK_OEM_4 = 219 '[ {
        VK_OEM_5 = 220     '\ |
        VK_OEM_6 = 221     '] }
        VK_OEM_7 = 222     '^ ~
        VK_OEM_102 = 226     '\ _
        VK_OEM_PLUS = 187 '; +
        VK_OEM_MINUS = 189 '- =
        VK_OEM_PERIOD = 190
        VK_OEM_COMMA = 188
        VK_NUMPAD0 = 96
        VK_NUMPAD1 = 97
        VK_NUMPAD2 = 98
        VK_NUMPAD3 = 99
        VK_NUMPAD4 = 100
        VK_NUMPAD5 = 101
        VK_NUMPAD6 = 102
        VK_NUMPAD7 = 103
        VK_NUMPAD8 = 104
        VK_NUMPAD9 = 105
        VK_MULTIPLY = 106
        VK_ADD = 107
        VK_SEPARATOR = 108
        VK_SUBTRACT = 109
        VK_DECIMAL = 110
        VK_DIVIDE = 111
        VK_F1 = 112
        VK_F2 = 113
        VK_F3 = 114
        VK_F4 = 115
        VK_F5 = 116
        VK_F6 = 117
        VK_F7 = 118
        VK_F8 = 119
        VK_F9 = 120
        VK_F10 = 121
        VK_F11 = 122
        VK_F12 = 123 'F12
        VK_F13 = 124
        VK_F14 = 125
        VK_F15 = 126
        VK_F16 = 127
        VK_F17 = 128
        VK_F18 = 129
        VK_F19 = 130
        VK_F20 = 131
        VK_F21 = 132
        VK_F22 = 133
        VK_F23 = 134
        VK_F24 = 135
        VK_NUMLOCK = 144
    End Enum

    ''' <summary>
    ''' Two 64-bit coordinates. Unlike Point, this does not match a 32-bit native point layout.
    ''' </summary>
    Friend Structure Int64Pair
        Public x As Long
        Public y As Long
    End Structure

    ''' <summary>
    ''' Selects which DPI GetDpiForMonitor returns. EffectiveDpi (0) is the value scaled by user
    ''' settings.
    ''' </summary>
    Friend Enum MonitorDpiType As Integer
        EffectiveDpi = 0
        AngularDpi = 1
        RawDpi = 2
    End Enum

    ''' <summary>
    ''' inputType selects which member of inputData SendInput reads. An array of these goes to
    ''' SendInput with cbSize equal to one element's marshalled size.
    ''' </summary>
    Friend Structure InputEvent
        Public inputType As Integer
        Public inputData As InputUnion
    End Structure

    ''' <summary>
    ''' Signature for SetWindowsHookEx callbacks. Return CallNextHookEx's result to let the event
    ''' continue, or a non-zero value to swallow it.
    ''' </summary>
    Friend Delegate Function HookProc(ByVal nCode As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer

    ''' <summary>
    ''' dx and dy are relative moves unless dwFlags marks them absolute. Absolute values are
    ''' normalised to 0 to 65535 across the screen.
    ''' </summary>
    Friend Structure MouseInputData
        Public dx As Integer
        Public dy As Integer
        Public mouseData As Integer
        Public dwFlags As Integer
        Public time As Integer
        Public dwExtraInfo As IntPtr
    End Structure

    ''' <summary>
    ''' handled lets a listener mark the key event as consumed so the hook procedure can decide
    ''' whether to call the next hook.
    ''' </summary>
    Friend Structure KeyboardHookInput
        Public message As UInteger
        Public keyInfo As KeyEventInfo
        Public handled As Boolean
    End Structure

    ''' <summary>
    ''' Backed by Long because WS_POPUP (2147483648) exceeds Integer. Several names are aliases with
    ''' equal values, such as WS_CHILD and WS_CHILDWINDOW, and WS_ICONIC and WS_MINIMIZE.
    ''' </summary>
    Friend Enum WindowStyleFlags As Long
        WS_BORDER = 8388608
        WS_CAPTION = 12582912
        WS_CHILD = 1073741824
        WS_CHILDWINDOW = 1073741824
        WS_CLIPCHILDREN = 33554432
        WS_CLIPSIBLINGS = 67108864
        WS_DISABLED = 134217728
        WS_DLGFRAME = 4194304
        WS_GROUP = 131072
        WS_HSCROLL = 1048576
        WS_ICONIC = 536870912
        WS_MAXIMIZE = 16777216
        WS_MAXIMIZEBOX = 65536
        WS_MINIMIZE = 536870912
        WS_MINIMIZEBOX = 131072
        WS_OVERLAPPED = 0
        WS_POPUP = 2147483648
        WS_SIZEBOX = 262144
        WS_SYSMENU = 524288
        WS_TABSTOP = 65536
        WS_THICKFRAME = 262144
        WS_TILED = 0
        WS_VISIBLE = 268435456
        WS_VSCROLL = 2097152
    End Enum

    ''' <summary>
    ''' COM dispatches by slot position, so members must stay in exactly this order. PreserveSig
    ''' makes each method return its HRESULT as an Integer instead of throwing. The Guid identifies
    ''' the interface requested through SHGetImageList's riid.
    ''' </summary>
    <ComImportAttribute(), InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown), GuidAttribute("46eb5926-582e-4017-9fdf-e8998daa0950")>
    Friend Interface IImageList
        <PreserveSig()> Function Add(ByVal hbmImage As IntPtr, ByVal hbmMask As IntPtr, ByRef pi As Integer) As Integer
        <PreserveSig()> Function ReplaceIcon(ByVal i As Integer, ByVal hicon As IntPtr, ByRef pi As Integer) As Integer
        <PreserveSig()> Function SetOverlayImage(ByVal iImage As Integer, ByVal iOverlay As Integer) As Integer
        <PreserveSig()> Function Replace(ByVal i As Integer, ByVal hbmImage As IntPtr, ByVal hbmMask As IntPtr) As Integer
        <PreserveSig()> Function AddMasked(ByVal hbmImage As IntPtr, ByVal crMask As Integer, ByRef pi As Integer) As Integer
        <PreserveSig()> Function Draw(ByRef pimldp As ImageListDrawParams) As Integer
        <PreserveSig()> Function Remove(ByVal i As Integer) As Integer
        ''' <summary>
        ''' The returned icon handle belongs to the caller and must be released with DestroyIcon.
        ''' </summary>
        <PreserveSig()> Function GetIcon(ByVal i As Integer, ByVal flags As Integer, ByRef picon As IntPtr) As Integer
        <PreserveSig()> Function GetImageInfo(ByVal i As Integer, ByRef pImageInfo As ImageInfo) As Integer
        <PreserveSig()> Function Copy(ByVal iDst As Integer, ByVal punkSrc As IImageList, ByVal iSrc As Integer, ByVal uFlags As Integer) As Integer
        <PreserveSig()> Function Merge(ByVal i1 As Integer, ByVal punk2 As IImageList, ByVal i2 As Integer, ByVal dx As Integer, ByVal dy As Integer, ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
        <PreserveSig()> Function Clone(ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
        <PreserveSig()> Function GetImageRect(ByVal i As Integer, ByRef prc As Rectangle) As Integer
        <PreserveSig()> Function GetIconSize(ByRef cx As Integer, ByRef cy As Integer) As Integer
        <PreserveSig()> Function SetIconSize(ByVal cx As Integer, ByVal cy As Integer) As Integer
        <PreserveSig()> Function GetImageCount(ByRef pi As Integer) As Integer
        <PreserveSig()> Function SetImageCount(ByVal uNewCount As Integer) As Integer
        <PreserveSig()> Function SetBkColor(ByVal clrBk As Integer, ByRef pclr As Integer) As Integer
        <PreserveSig()> Function GetBkColor(ByRef pclr As Integer) As Integer
        <PreserveSig()> Function BeginDrag(ByVal iTrack As Integer, ByVal dxHotspot As Integer, ByVal dyHotspot As Integer) As Integer
        <PreserveSig()> Function EndDrag() As Integer
        <PreserveSig()> Function DragEnter(ByVal hwndLock As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
        <PreserveSig()> Function DragLeave(ByVal hwndLock As IntPtr) As Integer
        <PreserveSig()> Function DragMove(ByVal x As Integer, ByVal y As Integer) As Integer
        <PreserveSig()> Function SetDragCursorImage(ByRef punk As IImageList, ByVal iDrag As Integer, ByVal dxHotspot As Integer, ByVal dyHotspot As Integer) As Integer
        <PreserveSig()> Function DragShowNolock(ByVal fShow As Integer) As Integer
        <PreserveSig()> Function GetDragImage(ByRef ppt As Point, ByRef pptHotspot As Point, ByRef riid As Guid, ByRef ppv As IntPtr) As Integer
        <PreserveSig()> Function GetItemFlags(ByVal i As Integer, ByRef dwFlags As Integer) As Integer
        <PreserveSig()> Function GetOverlayImage(ByVal iOverlay As Integer, ByRef piIndex As Integer) As Integer
    End Interface

    ''' <summary>
    ''' Holds edges, not sizes. Width is Right - Left, so Left 100 and Right 400 give 300.
    ''' </summary>
    Friend Structure BoundsRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' Plain data record with no native counterpart, filled and read only by managed code.
    ''' </summary>
    Friend Structure ScreenMetricsBlock
        Public Width As Integer
        Public Height As Integer
        Public DpiX As Integer
        Public DpiY As Integer
        Public Scale As Integer
    End Structure

    ''' <summary>
    ''' The UI suffix keeps these literals unsigned. Without it, &amp;H80000000 is the Integer
    ''' -2147483648 and cannot fill a UInteger enum.
    ''' </summary>
    Friend Enum AccessRightFlags As UInteger
        GENERIC_ALL = &H10000000UI
        GENERIC_EXECUTE = &H20000000UI
        GENERIC_WRITE = &H40000000UI
        GENERIC_READ = &H80000000UI
    End Enum

    ''' <summary>
    ''' length must be set to the structure's marshalled size before GetWindowPlacement. showCmd
    ''' then reports the normal, minimized or maximized state.
    ''' </summary>
    Friend Structure WindowPlacement
        Public length As UInteger
        Public flags As UInteger
        Public showCmd As UInteger
        Public ptMinPosition As Point
        Public ptMaxPosition As Point
        Public rcNormalPosition As Rectangle
    End Structure

    ''' <summary>
    ''' ModeNone and ModeDefault are both 0, so they compare equal and ToString may print either
    ''' name.
    ''' </summary>
    Friend Enum ModeSelection As Integer
        ModeNone = 0
        ModeOne = 1
        ModeTwo = 2
        ModeDefault = 0
    End Enum

    ''' <summary>
    ''' All three members start at offset 0 and overlap, so the union is as large as its largest
    ''' member. Only the member matching InputEvent.inputType is meaningful.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)>
    Friend Structure InputUnion
        <FieldOffset(0)>
        Public mi As MouseInputData
        <FieldOffset(0)>
        Public ki As KeyboardInputData
        <FieldOffset(0)>
        Public hi As HardwareInputData
    End Structure

    ''' <summary>
    ''' Carries a raw message number plus the two halves of its parameter for hardware input events.
    ''' </summary>
    Friend Structure HardwareInputData
        Dim uMsg As UInt32
        Dim wParamL As UInt16
        Dim wParamH As UInt16
    End Structure

    ''' <summary>
    ''' Filled by IImageList.GetImageInfo. The bitmap handles belong to the image list and are not
    ''' freed by the caller.
    ''' </summary>
    Friend Structure ImageInfo
        Dim hbmImage, hbmMask As IntPtr
        Dim cPlanes, cBitsPerPixel As Integer
        Dim rcImage As Rectangle
    End Structure

    ''' <summary>
    ''' cbSize must be set to the marshalled size before IImageList.Draw. himl and i choose the
    ''' image, and hdcDst with x and y choose where it is drawn.
    ''' </summary>
    Friend Structure ImageListDrawParams

        Dim cbSize As Integer

        Dim himl As IntPtr

        Dim i As Integer

        Dim hdcDst As IntPtr

        Dim x, y, cx, cy, xBitmap, yBitmap As Integer

        Dim rgbBk, rgbFg As Integer

        Dim fStyle, dwRop As Integer

        Dim fState, Frame, crEffect As Integer

    End Structure

#End Region

End Class
