
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms as Sub Main does, on one UI thread for the whole run, each test with a
''' settings folder of its own; answers the modal dialogs a step opens; drives X with xdotool.
''' </summary>
Friend Module TestSupport

    Private ReadOnly work As New BlockingCollection(Of Action)
    Private uiThread As Thread

    ''' <summary>The texts of the message boxes answered by Reply.</summary>
    Friend ReadOnly Messages As New List(Of String)

    ''' <summary>Runs body on the UI thread and waits for it; its exception fails the test.</summary>
    Friend Sub OnUi(body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(Sub()
                                      For Each item As Action In work.GetConsumingEnumerable()
                                          item()
                                      Next
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         Messages.Clear()
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         CloseAll()
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>A new, empty folder whose "cfg" child is the XDG config home.</summary>
    Friend Function NewConfigHome() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "wp-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Starts the settings form on configHome; the load runs and the window hides itself.</summary>
    Friend Function StartProgram(Optional configHome As String = Nothing) As SettingsForm
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", If(configHome, NewConfigHome()) & "/cfg")
        Dim form As New SettingsForm()
        form.Show()
        Pump(300)
        Return form
    End Function

    ''' <summary>Starts the program on a new folder whose main file holds the given lines.</summary>
    Friend Function StartWithSettings(ParamArray parts As String()()) As SettingsForm
        Return Restart(StartProgram(), parts.SelectMany(Function(part) part).ToArray())
    End Function

    ''' <summary>Ends the program's forms and starts it again on the same folder, first writing
    ''' the main file when lines are given.</summary>
    Friend Function Restart(form As SettingsForm, ParamArray lines As String()) As SettingsForm
        Dim home As String = IO.Path.GetDirectoryName(MainFile(form))
        If lines.Length > 0 Then WriteSettings(MainFile(form), lines)
        CloseAll()
        Return StartProgram(home)
    End Function

    ''' <summary>The main-file lines of item index of a group.</summary>
    Friend Function Row(index As Integer, name As String, shortcut As String, width As Integer, height As Integer, x As Integer, y As Integer, processName As String) As String()
        Dim n As String = index.ToString("00")
        Return {"ST,AreaName" & n & "=" & name, "ST,ShortCutKey" & n & "=" & shortcut, "ST,SizeX" & n & "=" & width, "ST,SizeY" & n & "=" & height,
                "ST,PosX" & n & "=" & x, "ST,PosY" & n & "=" & y, "ST,ProcessName" & n & "=" & processName}
    End Function

    ''' <summary>Opens the settings window with a right click on the floating button.</summary>
    Friend Sub OpenSettings(form As SettingsForm)
        ClickOn(FloatingButton().ButtonRun, 3)
        Assert.True(WaitUntil(Function() form.Visible), "the settings window did not open")
    End Sub

    ''' <summary>True when window can take Ctrl+Shift+key, i.e. no program holds that shortcut.</summary>
    Friend Function ShortcutIsFree(window As IntPtr, key As Keys) As Boolean
        Dim free As Boolean = WinApi.RegisterHotKey(window, 99, 6, CUInt(key))
        If free Then WinApi.UnregisterHotKey(window, 99)
        Return free
    End Function

    ''' <summary>Where the program keeps its main file for configHome.</summary>
    Friend Function MainFile(form As SettingsForm) As String
        Return form.Scale.EnvironmentFilePath
    End Function

    Friend Function FloatingButton() As FloatingButtonForm
        Return Application.OpenForms.OfType(Of FloatingButtonForm)().First()
    End Function

    ''' <summary>Releases the hotkeys a test left and closes every form.</summary>
    Private Sub CloseAll()
        For Each form As SettingsForm In Application.OpenForms.OfType(Of SettingsForm)().ToList()
            If form.Scale.KeyCodes IsNot Nothing Then
                For Each code As Short In form.Scale.KeyCodes
                    form.DialogHelper.ReleaseHook(code)
                Next
            End If
        Next
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
        Application.DoEvents()
    End Sub

    Friend Sub Pump(milliseconds As Integer)
        WaitUntil(Function() False, milliseconds)
    End Sub

    ''' <summary>Pumps messages until condition holds or the time is up; returns the condition.</summary>
    Friend Function WaitUntil(condition As Func(Of Boolean), Optional milliseconds As Integer = 5000) As Boolean
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If condition() Then Return True
            Thread.Sleep(10)
        Loop While watch.ElapsedMilliseconds < milliseconds
        Return condition()
    End Function

    ''' <summary>
    ''' Runs action; each modal dialog it opens is handed, in turn, to the next step. A dialog no
    ''' step is left for after 15 s is cancelled and fails the test.
    ''' </summary>
    Friend Sub WithDialogs(action As Action, ParamArray steps As Action(Of Form)())
        Dim pending As New Queue(Of Action(Of Form))(steps)
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Dim lastDialog As Form = Nothing
        Dim stray As String = Nothing
        Dim timer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If dialog Is Nothing Then lastDialog = Nothing : Exit Sub
                If dialog Is lastDialog Then Exit Sub
                lastDialog = dialog
                If pending.Count > 0 Then
                    Dim stepAction As Action(Of Form) = pending.Dequeue()
                    dialog.BeginInvoke(Sub() stepAction(dialog))
                ElseIf watch.ElapsedMilliseconds > 15000 Then
                    stray = If(MessageText(dialog), dialog.Text)
                    dialog.DialogResult = DialogResult.Cancel
                End If
            End Sub
        timer.Start()
        Try
            action()
            WaitUntil(Function() pending.Count = 0 AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Modal AndAlso f.Visible), 3000)
        Finally
            timer.Dispose()
        End Try
        Assert.True(stray Is Nothing, "unexpected dialog: " & stray)
        Assert.True(pending.Count = 0, pending.Count & " dialog step(s) never reached")
    End Sub

    ''' <summary>A step that records a message box's text and answers it with result.</summary>
    Friend Function Reply(Optional result As DialogResult = DialogResult.OK) As Action(Of Form)
        Return Sub(dialog)
                   Messages.Add(MessageText(dialog))
                   dialog.DialogResult = result
               End Sub
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm), Nothing for other forms.</summary>
    Friend Function MessageText(dialog As Form) As String
        Dim field As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return If(field Is Nothing, Nothing, CStr(field.GetValue(dialog)))
    End Function

    ''' <summary>Writes a main settings file in the program's "key=value" form.</summary>
    Friend Sub WriteSettings(path As String, ParamArray lines As String())
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllLines(path, lines)
    End Sub

    Friend Sub XDo(arguments As String)
        Using tool As Process = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False})
            tool.WaitForExit()
        End Using
    End Sub

    ''' <summary>Clicks the screen point of a control with the given X button (1 left, 3 right).</summary>
    Friend Sub ClickOn(control As Control, button As Integer)
        Dim point As Point = control.PointToScreen(New Point(control.Width \ 2, control.Height \ 2))
        XDo("mousemove " & point.X & " " & point.Y & " click " & button)
    End Sub

    ''' <summary>Clicks a cell of the settings list.</summary>
    Friend Sub ClickCell(form As SettingsForm, column As Integer, row As Integer)
        Dim grid As DataGridView = form.DataGridViewSettingArea
        Dim cell As Rectangle = grid.GetCellDisplayRectangle(column, row, False)
        Dim point As Point = grid.PointToScreen(New Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2))
        Pump(600)
        XDo("mousemove " & point.X & " " & point.Y & " click 1")
    End Sub

    ''' <summary>A dialog step that moves the pointer over the dialog and types keys there.</summary>
    Friend Sub TypeInto(dialog As Form, keys As String)
        Dim centre As Point = dialog.PointToScreen(New Point(dialog.ClientSize.Width \ 2, 10))
        XDo("mousemove " & centre.X & " " & centre.Y & " windowfocus " & dialog.Handle.ToInt64() & " key " & keys)
        Pump(300)
    End Sub

    ''' <summary>The texts of the settings list, one "|"-joined string a row.</summary>
    Friend Function Cells(form As SettingsForm) As String()
        Return form.DataGridViewSettingArea.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToArray()
    End Function

    ''' <summary>Starts an xmessage window at x,y and waits until it is mapped.</summary>
    Friend Function StartTarget(x As Integer, y As Integer) As Process
        Dim target As Process = Process.Start(New ProcessStartInfo("xmessage", "-geometry +" & x & "+" & y & " target") With {.UseShellExecute = False})
        Assert.True(WaitUntil(Function() TargetWindow(target) <> IntPtr.Zero), "xmessage did not appear")
        Return target
    End Function

    ''' <summary>The top-level window of process, as the program's own window enumeration sees it.</summary>
    Friend Function TargetWindow(target As Process) As IntPtr
        Dim found As IntPtr = IntPtr.Zero
        WinApi.EnumWindows(Function(hwnd, lParam)
                               Dim pid As Integer = 0
                               WinApi.GetWindowThreadProcessId(hwnd, pid)
                               If pid = target.Id Then found = hwnd
                               Return found = IntPtr.Zero
                           End Function, 0)
        Return found
    End Function

    Friend Function WindowRect(window As IntPtr) As Rectangle
        Dim bounds As New WinApi.BoundsRect()
        WinApi.GetWindowRect(window, bounds)
        Return Rectangle.FromLTRB(bounds.Left, bounds.Top, bounds.Right, bounds.Bottom)
    End Function

End Module
