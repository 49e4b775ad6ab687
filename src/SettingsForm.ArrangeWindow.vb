Option Infer On

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Partial Public Class SettingsForm
    Inherits Form

#Region "WindowCheck"
    Friend Delegate Sub _
            SetBoundsCallback _
            (setPos As Point,
             setSize As Size)

    Friend Delegate Sub _
        RefreshCallback()

    Friend Delegate Sub RedrawCallback()

#End Region 'WindowCheck

#Region "MainAction"

    Friend NotInheritable Partial Class ArrangeContext
        Public ThreadContext As ThreadLocal(Of SettingsManager.NativeWindowData)
        Public ProcessListed As Boolean
        Public ForegroundHandle As IntPtr
        Public Owner As SettingsForm

        ''' <summary>
        ''' Runs once per handle index. The thread-local record is reused across iterations on the
        ''' same thread, so every field is reset first to keep values from an earlier index out of
        ''' this one. Every exit writes data back to ThreadContext.
        ''' </summary>
        Friend Sub ArrangeWindow(index As Integer, loopState As ParallelLoopState)
            Dim data As SettingsManager.NativeWindowData = ThreadContext.Value
            data.IsEnabled = False
            data.WindowHandle = IntPtr.Zero
            data.IsVisible = False
            data.LeftPosition = 0
            data.TopPosition = 0
            data.IsTopMost = False
            data.Index = 0
            data.Count = 0
            data.Flags = 0
            data.Level = 0
            data.Code = 0
            data.Title = ""
            data.TitleBuffer = New StringBuilder(256)
            data.StyleFlags = 0UI
            data.ExStyleFlags = 0UI
            data.ColorKey = 0UI
            data.Alpha = 0UI
            data.CursorPosition = Nothing
            data.ParentHandle = IntPtr.Zero
            data.Info = Nothing
            ' An empty handle slot leaves the record disabled with all fields reset.
            If IsNothing(Owner.DialogHelper.Api.ExtraIconHandles(index)) Then
                ThreadContext.Value = data
                Return
            End If
            data.WindowHandle = Owner.DialogHelper.Api.ExtraIconHandles(index)
            WinApi.GetWindowThreadProcessId(data.WindowHandle, data.Code)
            Dim proc As Process = Process.GetProcessById(data.Code)
            data.Title = proc.ProcessName
            ' A non-empty process name for the slot selects matching by name. An empty one falls
            ' through to matching only the foreground window.
            If Not String.IsNullOrEmpty(Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).ProcessNames(Owner.Scale.HotkeyRow)) Then
                ProcessListed = True
                If Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).ProcessNames(Owner.Scale.HotkeyRow) = data.Title Then
                    data.TitleBuffer.Clear()
                    WinApi.GetClassName(data.WindowHandle, data.TitleBuffer, data.TitleBuffer.Capacity)
                    ' Class names are compared exactly, so only windows whose class is listed are
                    ' skipped.
                    For Each className As String In Owner.Scale.ExcludedClassNames
                        If data.TitleBuffer.ToString() = className Then
                            data.IsEnabled = False
                            ThreadContext.Value = data
                            Return
                        End If
                    Next
                    ' The window is restored before GetWindowRect so the rectangle read is not
                    ' that of the minimized window.
                    If Owner.LoadedSettings.IsStatusReleased AndAlso WinApi.IsIconic(data.WindowHandle) Then
                        WinApi.ShowWindow(data.WindowHandle, 9)
                    End If
                    If Not WinApi.GetWindowRect(data.WindowHandle, data.Info) Then
                        ThreadContext.Value = data
                        Return
                    End If
                    ' A rectangle with zero width or height is rejected, leaving the record
                    ' disabled.
                    If data.Info.Left = data.Info.Right OrElse data.Info.Top = data.Info.Bottom Then
                        ThreadContext.Value = data
                        Return
                    End If
                    data.IsEnabled = True
                Else
                    data.IsEnabled = False
                    ThreadContext.Value = data
                    Return
                End If
            ElseIf Not IsNothing(ForegroundHandle) AndAlso ForegroundHandle = data.WindowHandle Then
                WinApi.GetClassName(data.WindowHandle, data.TitleBuffer, data.TitleBuffer.Capacity)
                For Each processName As String In Owner.Scale.ExcludedProcessNames
                    If proc.ProcessName = processName Then
                        data.IsEnabled = False
                        ThreadContext.Value = data
                        Return
                    End If
                Next
                If Not WinApi.GetWindowRect(data.WindowHandle, data.Info) Then
                    data.IsEnabled = False
                    ThreadContext.Value = data
                    Return
                End If
                If data.Info.Left = data.Info.Right OrElse data.Info.Top = data.Info.Bottom Then
                    data.IsEnabled = False
                    ThreadContext.Value = data
                    Return
                End If
                data.IsEnabled = True
            Else
                data.IsEnabled = False
                ThreadContext.Value = data
                Return
            End If
            If data.IsEnabled Then
                ' Width and height both 0 keep the window's current size. IsTopMost records
                ' whether the saved size is used instead.
                If Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesX(Owner.Scale.HotkeyRow) = 0 And Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesY(Owner.Scale.HotkeyRow) = 0 Then
                    data.IsTopMost = False
                    data.Info = Nothing
                    If WinApi.GetWindowRect(data.WindowHandle, data.Info) Then
                        data.Index = Math.Abs(data.Info.Right - data.Info.Left)
                        data.Count = Math.Abs(data.Info.Bottom - data.Info.Top)
                    Else
                        ThreadContext.Value = data
                        Return
                    End If
                Else
                    data.IsTopMost = True
                    data.Index = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesX(Owner.Scale.HotkeyRow)
                    data.Count = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesY(Owner.Scale.HotkeyRow)
                    ' A maximized window is restored so the saved size can take effect.
                    If WinApi.IsZoomed(data.WindowHandle) Then
                        WinApi.ShowWindow(data.WindowHandle, 9)
                    End If
                End If
                ' Left and top both 99999 keep the window's current position. IsVisible records
                ' whether the saved position is used.
                If Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsX(Owner.Scale.HotkeyRow) = 99999 And Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsY(Owner.Scale.HotkeyRow) = 99999 Then
                    data.IsVisible = False
                    data.Info = Nothing
                    If WinApi.GetWindowRect(data.WindowHandle, data.Info) Then
                        data.LeftPosition = data.Info.Left
                        data.TopPosition = data.Info.Top
                    Else
                        ThreadContext.Value = data
                        Return
                    End If
                Else
                    data.IsVisible = True
                    data.LeftPosition = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsX(Owner.Scale.HotkeyRow)
                    data.TopPosition = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsY(Owner.Scale.HotkeyRow)
                    If WinApi.IsZoomed(data.WindowHandle) Then
                        WinApi.ShowWindow(data.WindowHandle, 9)
                    End If
                End If
                ' StyleFlags and ExStyleFlags receive the DPI of the monitor nearest the window.
                ' ColorKey and Alpha receive the DPI of the monitor nearest the target point.
                data.ParentHandle = WinApi.MonitorFromWindow(data.WindowHandle, 2)
                If Not IsNothing(data.ParentHandle) Then
                    WinApi.GetDpiForMonitor(data.ParentHandle, 0, data.StyleFlags, data.ExStyleFlags)
                    data.ParentHandle = IntPtr.Zero
                    data.CursorPosition.X = data.LeftPosition
                    data.CursorPosition.Y = data.TopPosition
                    data.ParentHandle = WinApi.MonitorFromPoint(data.CursorPosition, 2)
                    If Not IsNothing(data.ParentHandle) Then
                        WinApi.GetDpiForMonitor(data.ParentHandle, 0, data.ColorKey, data.Alpha)
                    End If
                End If
                data.Flags = data.Index
                data.Level = data.Count
                ' Width prefers the X DPI pair and falls back to the Y pair. No scaling is done
                ' when both DPIs are 96 or when they are equal. For example, 800 * (144 / 96) =
                ' 1200.
                If data.StyleFlags > 0 AndAlso data.ColorKey > 0 Then
                    If (data.StyleFlags <> 96 OrElse data.ColorKey <> 96) AndAlso data.StyleFlags <> data.ColorKey Then
                        data.Flags = CInt(data.Index * (data.StyleFlags / data.ColorKey))
                    End If
                ElseIf data.ExStyleFlags > 0 AndAlso data.Alpha > 0 Then
                    If data.ExStyleFlags <> 96 OrElse data.Alpha <> 96 Then
                        If data.ExStyleFlags <> data.Alpha Then
                            data.Flags = CInt(data.Index * (data.ExStyleFlags / data.Alpha))
                        End If
                    End If
                End If
                ' Height prefers the Y DPI pair and falls back to the X pair, with the same skip
                ' rules as width.
                If data.ExStyleFlags > 0 AndAlso data.Alpha > 0 Then
                    If (data.ExStyleFlags <> 96 OrElse data.Alpha <> 96) AndAlso data.ExStyleFlags <> data.Alpha Then
                        data.Level = CInt(data.Count * (data.ExStyleFlags / data.Alpha))
                    End If
                ElseIf data.StyleFlags > 0 AndAlso data.ColorKey > 0 Then
                    If data.StyleFlags <> 96 OrElse data.ColorKey <> 96 Then
                        If data.StyleFlags <> data.ColorKey Then
                            data.Level = CInt(data.Count * (data.StyleFlags / data.ColorKey))
                        End If
                    End If
                End If
                ' With no process name configured, only the foreground window can match, so the
                ' first enabled result stops the parallel loop.
                If Not ProcessListed Then
                    loopState.Stop()
                End If
            End If
            ThreadContext.Value = data
        End Sub
    End Class

#End Region 'MainAction

End Class
