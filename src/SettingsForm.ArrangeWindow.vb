' Gathers, for one window handle at a time, what is needed to move and resize that window
' according to the hotkey row of the selected settings group. It runs as the body of a parallel
' loop that passes an index and a ParallelLoopState. Each call resets the thread-local
' NativeWindowData and decides whether the window qualifies: its process must match the row's
' process name, or, when the row names none, it must be the foreground window. It then fills in
' the target size, target position and both monitors' DPI, and writes the record back to
' ThreadContext.Value before every exit.
Option Infer On

Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading

Partial Public Class SettingsForm
    Inherits Form

#Region "WindowCheck"
    ''' <summary>
    ''' Delegate shape for handing a new position and size to a method that applies them.
    ''' </summary>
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
        ''' <summary>
        ''' Each thread keeps the record written by its previous call, so ArrangeWindow clears every
        ''' field before using it for a new index.
        ''' </summary>
        Public ThreadContext As ThreadLocal(Of SettingsManager.NativeWindowData)
        ''' <summary>
        ''' Set to True by any call that finds a process name in the row and never cleared here;
        ''' while it stays False the loop is stopped after the first qualifying window.
        ''' </summary>
        Public ProcessListed As Boolean
        ''' <summary>
        ''' Compared with each window's handle only when the row has no process name.
        ''' </summary>
        Public ForegroundHandle As IntPtr
        Public Owner As SettingsForm

        Friend Sub ArrangeWindow(index As Integer, loopState As ParallelLoopState)
            ' Reset each field so nothing from this thread's previous index carries over; the
            ' ClassName buffer's capacity of 256 is passed to GetClassName as the maximum length.
            Dim data As SettingsManager.NativeWindowData = ThreadContext.Value
            data.IsEnabled = False
            data.WindowHandle = IntPtr.Zero
            data.UsesSavedPosition = False
            data.LeftPosition = 0
            data.TopPosition = 0
            data.UsesSavedSize = False
            data.Width = 0
            data.Height = 0
            data.ScaledWidth = 0
            data.ScaledHeight = 0
            data.ProcessId = 0
            data.ProcessName = ""
            data.ClassName = New StringBuilder(256)
            data.WindowDpiX = 0UI
            data.WindowDpiY = 0UI
            data.TargetDpiX = 0UI
            data.TargetDpiY = 0UI
            data.TargetPoint = Nothing
            data.MonitorHandle = IntPtr.Zero
            data.Bounds = Nothing
            ' An empty slot in the handle list stores the reset record, with IsEnabled False, and
            ' skips the window.
            If IsNothing(Owner.DialogHelper.Api.WindowHandles(index)) Then
                ThreadContext.Value = data
                Return
            End If
            data.WindowHandle = Owner.DialogHelper.Api.WindowHandles(index)
            ' ProcessId is filled through the by-reference argument; GetProcessById throws if that
            ' process has already exited.
            WinApi.GetWindowThreadProcessId(data.WindowHandle, data.ProcessId)
            Dim proc As Process = Process.GetProcessById(data.ProcessId)
            data.ProcessName = proc.ProcessName
            ' With a process name in the row, only windows whose process name equals it qualify.
            If Not String.IsNullOrEmpty(Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).ProcessNames(Owner.Scale.HotkeyRow)) Then
                ProcessListed = True
                If Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).ProcessNames(Owner.Scale.HotkeyRow) = data.ProcessName Then
                    data.ClassName.Clear()
                    WinApi.GetClassName(data.WindowHandle, data.ClassName, data.ClassName.Capacity)
                    ' A window whose class name equals any ExcludedClassNames entry is skipped.
                    For Each className As String In Owner.Scale.ExcludedClassNames
                        If data.ClassName.ToString() = className Then
                            data.IsEnabled = False
                            ThreadContext.Value = data
                            Return
                        End If
                    Next
                    ' When IsStatusReleased is set, a minimized window is passed to ShowWindow
                    ' before GetWindowRect reads its rectangle.
                    If Owner.LoadedSettings.IsStatusReleased AndAlso WinApi.IsIconic(data.WindowHandle) Then
                        WinApi.ShowWindow(data.WindowHandle, 9)
                    End If
                    If Not WinApi.GetWindowRect(data.WindowHandle, data.Bounds) Then
                        ThreadContext.Value = data
                        Return
                    End If
                    ' A rectangle with zero width or height is treated as not arrangeable, and
                    ' IsEnabled stays False.
                    If data.Bounds.Left = data.Bounds.Right OrElse data.Bounds.Top = data.Bounds.Bottom Then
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
                WinApi.GetClassName(data.WindowHandle, data.ClassName, data.ClassName.Capacity)
                For Each processName As String In Owner.Scale.ExcludedProcessNames
                    If proc.ProcessName = processName Then
                        data.IsEnabled = False
                        ThreadContext.Value = data
                        Return
                    End If
                Next
                If Not WinApi.GetWindowRect(data.WindowHandle, data.Bounds) Then
                    data.IsEnabled = False
                    ThreadContext.Value = data
                    Return
                End If
                If data.Bounds.Left = data.Bounds.Right OrElse data.Bounds.Top = data.Bounds.Bottom Then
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
                ' Width and height both 0 keep the window's current size. UsesSavedSize records
                ' whether the saved size is used instead.
                If Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesX(Owner.Scale.HotkeyRow) = 0 And Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesY(Owner.Scale.HotkeyRow) = 0 Then
                    data.UsesSavedSize = False
                    data.Bounds = Nothing
                    If WinApi.GetWindowRect(data.WindowHandle, data.Bounds) Then
                        ' Width and height come from the current rectangle, for example Left 100
                        ' and Right 900 give Width 800.
                        data.Width = Math.Abs(data.Bounds.Right - data.Bounds.Left)
                        data.Height = Math.Abs(data.Bounds.Bottom - data.Bounds.Top)
                    Else
                        ThreadContext.Value = data
                        Return
                    End If
                Else
                    data.UsesSavedSize = True
                    data.Width = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesX(Owner.Scale.HotkeyRow)
                    data.Height = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).SizesY(Owner.Scale.HotkeyRow)
                    ' A maximized window is passed to ShowWindow before the saved size is applied
                    ' to it.
                    If WinApi.IsZoomed(data.WindowHandle) Then
                        WinApi.ShowWindow(data.WindowHandle, 9)
                    End If
                End If
                ' Left and top both 99999 keep the window's current position. UsesSavedPosition records
                ' whether the saved position is used.
                If Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsX(Owner.Scale.HotkeyRow) = 99999 And Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsY(Owner.Scale.HotkeyRow) = 99999 Then
                    data.UsesSavedPosition = False
                    data.Bounds = Nothing
                    If WinApi.GetWindowRect(data.WindowHandle, data.Bounds) Then
                        data.LeftPosition = data.Bounds.Left
                        data.TopPosition = data.Bounds.Top
                    Else
                        ThreadContext.Value = data
                        Return
                    End If
                Else
                    data.UsesSavedPosition = True
                    data.LeftPosition = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsX(Owner.Scale.HotkeyRow)
                    data.TopPosition = Owner.LoadedSettings.Groups(Owner.Scale.SelectedGroupIndex).PositionsY(Owner.Scale.HotkeyRow)
                    If WinApi.IsZoomed(data.WindowHandle) Then
                        WinApi.ShowWindow(data.WindowHandle, 9)
                    End If
                End If
                ' WindowDpiX and WindowDpiY receive the DPI of the monitor nearest the window.
                ' TargetDpiX and TargetDpiY receive the DPI of the monitor nearest the target point.
                data.MonitorHandle = WinApi.MonitorFromWindow(data.WindowHandle, 2)
                If Not IsNothing(data.MonitorHandle) Then
                    WinApi.GetDpiForMonitor(data.MonitorHandle, WinApi.MonitorDpiType.EffectiveDpi, data.WindowDpiX, data.WindowDpiY)
                    data.MonitorHandle = IntPtr.Zero
                    ' The target point is the final top-left corner, saved or current, so
                    ' TargetDpi describes the monitor the window will end up on.
                    data.TargetPoint.X = data.LeftPosition
                    data.TargetPoint.Y = data.TopPosition
                    data.MonitorHandle = WinApi.MonitorFromPoint(data.TargetPoint, 2)
                    If Not IsNothing(data.MonitorHandle) Then
                        WinApi.GetDpiForMonitor(data.MonitorHandle, WinApi.MonitorDpiType.EffectiveDpi, data.TargetDpiX, data.TargetDpiY)
                    End If
                End If
                ' Scaled sizes start equal to the requested size and change only when both DPIs
                ' are known and differ. Width is multiplied by window DPI over target DPI, for
                ' example Width 800 with WindowDpiX 144 and TargetDpiX 96 gives 800 * 1.5 = 1200.
                ' Width uses the X values and falls back to Y when X is unknown.
                data.ScaledWidth = data.Width
                data.ScaledHeight = data.Height
                If data.WindowDpiX > 0 AndAlso data.TargetDpiX > 0 Then
                    If (data.WindowDpiX <> 96 OrElse data.TargetDpiX <> 96) AndAlso data.WindowDpiX <> data.TargetDpiX Then
                        data.ScaledWidth = CInt(data.Width * (data.WindowDpiX / data.TargetDpiX))
                    End If
                ElseIf data.WindowDpiY > 0 AndAlso data.TargetDpiY > 0 Then
                    If data.WindowDpiY <> 96 OrElse data.TargetDpiY <> 96 Then
                        If data.WindowDpiY <> data.TargetDpiY Then
                            data.ScaledWidth = CInt(data.Width * (data.WindowDpiY / data.TargetDpiY))
                        End If
                    End If
                End If
                ' Height uses the Y ratio and falls back to X, for example Height 600 with
                ' WindowDpiY 96 and TargetDpiY 120 gives 600 * 0.8 = 480.
                If data.WindowDpiY > 0 AndAlso data.TargetDpiY > 0 Then
                    If (data.WindowDpiY <> 96 OrElse data.TargetDpiY <> 96) AndAlso data.WindowDpiY <> data.TargetDpiY Then
                        data.ScaledHeight = CInt(data.Height * (data.WindowDpiY / data.TargetDpiY))
                    End If
                ElseIf data.WindowDpiX > 0 AndAlso data.TargetDpiX > 0 Then
                    If data.WindowDpiX <> 96 OrElse data.TargetDpiX <> 96 Then
                        If data.WindowDpiX <> data.TargetDpiX Then
                            data.ScaledHeight = CInt(data.Height * (data.WindowDpiX / data.TargetDpiX))
                        End If
                    End If
                End If
                ' When the row names no process, only the foreground window is wanted, so once it
                ' has been prepared the loop is told to start no further iterations.
                If Not ProcessListed Then
                    loopState.Stop()
                End If
            End If
            ' Store the finished record in this thread's slot for the caller to read.
            ThreadContext.Value = data
        End Sub
    End Class

#End Region 'MainAction

End Class
