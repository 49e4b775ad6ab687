''' <summary>Standby toggle and positioning, with real X input through the program's own handlers.</summary>
Public Class StandbyTests

    ''' <summary>
    ''' The shortcut in the program's own settings notation.
    ''' </summary>
    Private Const CtrlShiftA As String = "[Ctrl]+[Shift]+A"
    ''' <summary>
    ''' Kept as an ARGB integer so it compares directly with the sampled pixel.
    ''' </summary>
    Private ReadOnly waitColour As Integer = Color.FromArgb(220, 140, 0).ToArgb()

    Private Function ButtonColour() As Integer
        ' Samples one pixel of the button's image; the standby and idle states draw it in
        ' different colours.
        Return CType(FloatingButton().ButtonRun.BackgroundImage, Bitmap).GetPixel(16, 16).ToArgb()
    End Function

    ''' <summary>True when another window can take Ctrl+Shift+key, i.e. the program does not hold it.</summary>
    Private Function KeyIsFree(Optional key As Keys = Keys.A) As Boolean
        ' Probes with the floating button's own window handle.
        Return ShortcutIsFree(FloatingButton().Handle, key)
    End Function

    <Fact>
    Public Sub LeftClickRegistersTheShortcutsAndSpaceReleasesThem()
        OnUi(Sub()
                 ' No AutoWait line, so the program starts out of standby with both shortcuts
                 ' free.
                 Dim form As SettingsForm = StartWithSettings(Row(0, "r", CtrlShiftA, 0, 0, 99999, 99999, ""), Row(1, "b", "[Ctrl]+[Shift]+B", 0, 0, 99999, 99999, ""))
                 Assert.True(KeyIsFree(), "free before")
                 ClickOn(FloatingButton().ButtonRun, 1)
                 Assert.True(WaitUntil(Function() form.Scale.IsWaiting), "standby after the click")
                 ' In standby the program holds A, so the probe's registration fails.
                 Assert.False(KeyIsFree())
                 Assert.Equal(waitColour, ButtonColour())
                 ' A click focuses the button where a window manager activates its window; here the test does.
                 FloatingButton().ButtonRun.Focus()
                 ' Focuses the button's window by handle before sending Space, so the key reaches
                 ' the button's handler.
                 XDo("windowfocus " & FloatingButton().Handle.ToInt64() & " key space")
                 Assert.True(WaitUntil(Function() Not form.Scale.IsWaiting), "released by Space")
                 Assert.True(KeyIsFree() AndAlso KeyIsFree(Keys.B), "both released by Space")
                 Assert.NotEqual(waitColour, ButtonColour())
                 ' Two more left clicks toggle standby on and then off, and the shortcuts are
                 ' released the same way Space released them.
                 ClickOn(FloatingButton().ButtonRun, 1)
                 Assert.True(WaitUntil(Function() form.Scale.IsWaiting), "standby again")
                 ClickOn(FloatingButton().ButtonRun, 1)
                 Assert.True(WaitUntil(Function() Not form.Scale.IsWaiting), "released by a click")
                 Assert.True(KeyIsFree() AndAlso KeyIsFree(Keys.B), "both released by a click")
             End Sub)
    End Sub

    <Fact>
    Public Sub TheSettingsWindowReleasesTheShortcutsAndCancelInStandbyTakesThemBack()
        OnUi(Sub()
                 ' AutoWait=ON puts the program into standby at load, so it holds both keys from
                 ' the start.
                 Dim form As SettingsForm = StartWithSettings({"BL,AutoWait=ON"}, Row(0, "r", CtrlShiftA, 0, 0, 99999, 99999, ""), Row(1, "b", "[Ctrl]+[Shift]+B", 0, 0, 99999, 99999, ""))
                 Assert.False(KeyIsFree())
                 OpenSettings(form)
                 ' While the settings window is open, both shortcuts are free.
                 Assert.True(KeyIsFree() AndAlso KeyIsFree(Keys.B))
                 form.ButtonCancel.PerformClick()
                 ' Cancel while in standby registers the keys again and restores the standby
                 ' colour.
                 Assert.False(KeyIsFree())
                 Assert.Equal(waitColour, ButtonColour())
             End Sub)
    End Sub

    <Fact>
    Public Sub DraggingMovesTheButtonWithoutStandby()
        OnUi(Sub()
                 Dim form As SettingsForm = StartProgram()
                 Dim start As Point = FloatingButton().ButtonRun.PointToScreen(New Point(10, 10))
                 ' Drags by 100,80 from a point 10,10 inside the button.
                 XDo("mousemove " & start.X & " " & start.Y & " mousedown 1 mousemove " & (start.X + 100) & " " & (start.Y + 80) & " mouseup 1")
                 ' Moving more than half the drag distance is taken as the sign that the drag was
                 ' handled.
                 Assert.True(WaitUntil(Function() FloatingButton().Location.X > start.X + 50))
                 ' A drag does not count as the click that enters standby.
                 Assert.False(form.Scale.IsWaiting)
                 ' The saved IconX equals the pointer's end X, start.X + 100.
                 Assert.Equal(start.X + 100, form.EditedSettings.IconX)
             End Sub)
    End Sub

    <Fact>
    Public Sub AShortcutTakenByAnotherWindowIsListedAfterMessage203()
        OnUi(Sub()
                 Dim form As SettingsForm = StartWithSettings(Row(0, "r", CtrlShiftA, 0, 0, 99999, 99999, ""))
                 ' The test takes Ctrl+Shift+A itself, with id 99, before the program tries, so
                 ' the program's registration fails.
                 Assert.True(WinApi.RegisterHotKey(FloatingButton().Handle, 99, 6, CUInt(Keys.A)))
                 Try
                     ' The left click tries to enter standby. The single message box that follows
                     ' is answered and recorded.
                     WithDialogs(Sub() ClickOn(FloatingButton().ButtonRun, 1), Reply())
                 Finally
                     ' Releasing the key in Finally keeps it from staying held when the click step
                     ' fails.
                     WinApi.UnregisterHotKey(FloatingButton().Handle, 99)
                 End Try
                 ' The message is text 203, a newline, then the shortcut that could not be taken.
                 Assert.Equal({form.Config.GetMessage(203) & Environment.NewLine & CtrlShiftA}, Messages)
             End Sub)
    End Sub

    <Fact>
    Public Sub AShortcutMovesAndSizesTheWindowsOfTheRowsProcessOnly()
        OnUi(Sub()
                 Dim target As Process = StartTarget(50, 600)
                 Try
                     ' The row asks for size 500x200 at 400,300, for process xmessage only.
                     Dim form As SettingsForm = StartWithSettings({"BL,AutoWait=ON"}, Row(0, "r", CtrlShiftA, 500, 200, 400, 300, "xmessage"))
                     Dim own As Rectangle = WindowRect(TargetWindow(Process.GetCurrentProcess()))
                     XDo("windowfocus " & TargetWindow(target).ToInt64() & " key ctrl+shift+a")
                     ' Rectangle(400, 300, 500, 200) means PosX/PosY set the place and SizeX/SizeY
                     ' the size. On failure the message shows the actual rectangle.
                     Assert.True(WaitUntil(Function() WindowRect(TargetWindow(target)) = New Rectangle(400, 300, 500, 200)), WindowRect(TargetWindow(target)).ToString())
                     ' The test's own window is not an xmessage window, so it must keep its
                     ' rectangle.
                     Assert.Equal(own, WindowRect(TargetWindow(Process.GetCurrentProcess())))
                 Finally
                     target.Kill()
                 End Try
             End Sub)
    End Sub

    ''' <summary>ArrangeWindow's rules: 99999/99999 keeps the place, 0/0 keeps the size, no process
    ''' moves the foreground window only, and excluded process names are left alone.</summary>
    <Fact>
    Public Sub ARowWithoutProcessMovesTheForegroundWindowKeepingWhatItLeavesUnset()
        OnUi(Sub()
                 Dim focused As Process = StartTarget(50, 600)
                 Dim other As Process = StartTarget(300, 600)
                 Try
                     ' Row 0 sets only a size and keeps the place (99999). Row 1 sets only a place
                     ' and keeps the size (0,0). Neither row names a process.
                     Dim form As SettingsForm = StartWithSettings({"BL,AutoWait=ON"}, Row(0, "size", CtrlShiftA, 300, 150, 99999, 99999, ""),
                                                                  Row(1, "place", "[Ctrl]+[Shift]+B", 0, 0, 200, 100, ""))
                     Dim focusedSize As Size = WindowRect(TargetWindow(focused)).Size
                     Dim otherRect As Rectangle = WindowRect(TargetWindow(other))
                     XDo("windowfocus " & TargetWindow(focused).ToInt64() & " key ctrl+shift+a")
                     ' A keeps the window's start place 50,600 and gives it the size 300x150.
                     Assert.True(WaitUntil(Function() WindowRect(TargetWindow(focused)) = New Rectangle(50, 600, 300, 150)), WindowRect(TargetWindow(focused)).ToString())
                     ' No windowfocus is sent, so the same window is still in the foreground for
                     ' B.
                     XDo("key ctrl+shift+b")
                     ' B moves it to 200,100 and keeps the 300x150 from the previous step.
                     Assert.True(WaitUntil(Function() WindowRect(TargetWindow(focused)) = New Rectangle(200, 100, 300, 150)), WindowRect(TargetWindow(focused)).ToString())
                     Assert.Equal(otherRect, WindowRect(TargetWindow(other)))

                     ' Both targets are xmessage, so excluding that name at run time must stop B
                     ' from moving the other window.
                     form.Scale.ExcludedProcessNames.Add("xmessage")
                     XDo("windowfocus " & TargetWindow(other).ToInt64() & " key ctrl+shift+b")
                     ' Nothing is expected to change, so there is no condition to wait for; it
                     ' just pumps for a fixed second.
                     Pump(1000)
                     Assert.Equal(otherRect, WindowRect(TargetWindow(other)))
                 Finally
                     focused.Kill()
                     other.Kill()
                 End Try
             End Sub)
    End Sub

End Class
