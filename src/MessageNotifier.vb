''' <summary>
''' Helper of the settings form: message boxes, array copies, the settings files and the
''' shortcut keys registered on the form's window.
''' </summary>
Public Class MessageNotifier

    ''' <summary>Conversions, rounding, text files, shortcuts and the window handles being arranged.</summary>
    Friend Api As WinApi = New WinApi()
    Private ownerForm As SettingsForm

    Public Sub New(ByVal owner As SettingsForm)
        ownerForm = owner
    End Sub

    ''' <summary>
    ''' target becomes a copy of source. A missing source leaves target as it was.
    ''' </summary>
    Friend Sub CloneArray(Of T)(ByVal source As T(), ByRef target As T())
        If source Is Nothing Then Exit Sub
        target = CType(source.Clone(), T())
    End Sub

    ''' <summary>
    ''' The array without the element at index; later elements move down by one.
    ''' </summary>
    Friend Sub RemoveArrayElement(Of T)(ByVal index As Integer, ByRef values As T())
        Dim list As New List(Of T)(values)
        list.RemoveAt(index)
        values = list.ToArray()
    End Sub

    Friend Sub ShowMessage(ByVal text As String, ByVal icon As MessageBoxIcon)
        MessageCommonDialogOK(text, icon)
    End Sub

    Friend Function MessageCommonDialogOK(ByVal text As String, ByVal icon As MessageBoxIcon, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK) As DialogResult
        Return MessageBox.Show(text, Application.ProductName, buttons, icon)
    End Function

    ''' <summary>
    ''' Reads a settings file written by cF_SettingSet: one "key=value" entry a line, in file
    ''' order. False when the file is missing or unreadable, or a line has no "=".
    ''' </summary>
    Friend Function cF_SettingGet(ByVal path As String, ByRef values As Dictionary(Of String, String), ByVal clear As Boolean) As Boolean
        Dim body As String = ""
        If Not Api.TryReadTextFile(path, body) Then Return False
        If clear Then values.Clear()
        For Each line As String In body.Replace(vbCr, "").Split(ControlChars.Lf)
            If line = "" Then Continue For
            Dim separator As Integer = line.IndexOf("="c)
            If separator < 0 Then Return False
            values(line.Substring(0, separator)) = line.Substring(separator + 1)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the entries as cF_SettingGet reads them. An empty dictionary (a failed export)
    ''' writes nothing and returns False.
    ''' </summary>
    Friend Function cF_SettingSet(ByVal path As String, ByVal values As Dictionary(Of String, String)) As Boolean
        Dim body As New System.Text.StringBuilder()
        For Each entry As KeyValuePair(Of String, String) In values
            body.Append(entry.Key).Append("="c).Append(entry.Value).Append(ControlChars.Lf)
        Next
        Return values.Count > 0 AndAlso Api.TryWriteTextFile(path, body.ToString())
    End Function

    ''' <summary>
    ''' The text of a key press as the shortcut dialog shows and stores it: the modifiers, then the
    ''' main key, e.g. "[Ctrl]+[Shift]+A". A modifier alone gives "[Ctrl]+".
    ''' </summary>
    Friend Function GetKeyText(ByVal e As KeyEventArgs) As String
        Dim text As String = ""
        If e.Control Then text &= "[Ctrl]+"
        If e.Shift Then text &= "[Shift]+"
        If e.Alt Then text &= "[Alt]+"
        Select Case e.KeyCode
            Case Keys.ControlKey, Keys.ShiftKey, Keys.Menu
            Case Else
                text &= e.KeyCode.ToString()
        End Select
        Return text
    End Function

    ''' <summary>
    ''' Registers the shortcut text made by GetKeyText as a system-wide hotkey of the settings
    ''' form; WM_HOTKEY then arrives with wParam = id. False when the text names no main key or
    ''' the key is taken.
    ''' </summary>
    Friend Function SetHook(ByVal id As Short, ByVal shortcut As String) As Boolean
        Dim modifiers As UInteger = 0
        Dim key As Keys
        If shortcut.Contains("[Alt]") Then modifiers = modifiers Or WinApi.HotkeyModAltFlag
        If shortcut.Contains("[Ctrl]") Then modifiers = modifiers Or WinApi.HotkeyModControlFlag
        If shortcut.Contains("[Shift]") Then modifiers = modifiers Or WinApi.HotkeyModShiftFlag
        If Not [Enum].TryParse(shortcut.Substring(shortcut.LastIndexOf("+"c) + 1), key) Then Return False
        Return WinApi.RegisterHotKey(ownerForm.Handle, id, modifiers, CUInt(key))
    End Function

    Friend Function ReleaseHook(ByVal id As Short) As Boolean
        Return WinApi.UnregisterHotKey(ownerForm.Handle, id)
    End Function

End Class
