' Stand-in for the Windows Script Host COM library (IWshRuntimeLibrary), which cannot be had
' outside Windows. Only the members the program calls. A shortcut is a plain text file of
' "name=value" lines; CreateShortcut of the same path reads it back.
Namespace Global.IWshRuntimeLibrary

    Public Interface IWshShortcut
        Property TargetPath As String
        Property Arguments As String
        Property WorkingDirectory As String
        Property Hotkey As String
        Property WindowStyle As Integer
        Property Description As String
        Property IconLocation As String
        Sub Save()
    End Interface

    Public Class IWshShell_Class
        Public Function CreateShortcut(ByVal pathLink As String) As Object
            ' Any path is taken here, unlike the real WSH, whose CreateShortcut raises an error
            ' unless the path ends in .lnk or .url.
            Return New IWshShortcut_Class(pathLink)
        End Function
    End Class

    Public Class IWshShortcut_Class
        Implements IWshShortcut

        Private ReadOnly fullName As String

        Public Sub New(ByVal pathLink As String)
            fullName = pathLink
            If Not IO.File.Exists(pathLink) Then Exit Sub
            For Each line As String In IO.File.ReadAllLines(pathLink)
                Dim separator As Integer = line.IndexOf("="c)
                If separator < 0 Then Continue For
                Dim value As String = line.Substring(separator + 1)
                Select Case line.Substring(0, separator)
                    Case "TargetPath" : TargetPath = value
                    Case "Arguments" : Arguments = value
                    Case "WorkingDirectory" : WorkingDirectory = value
                    Case "Hotkey" : Hotkey = value
                    Case "WindowStyle" : WindowStyle = CInt(value)
                    Case "Description" : Description = value
                    Case "IconLocation" : IconLocation = value
                End Select
            Next
        End Sub

        Public Property TargetPath As String = "" Implements IWshShortcut.TargetPath
        Public Property Arguments As String = "" Implements IWshShortcut.Arguments
        Public Property WorkingDirectory As String = "" Implements IWshShortcut.WorkingDirectory
        Public Property Hotkey As String = "" Implements IWshShortcut.Hotkey
        Public Property WindowStyle As Integer = 1 Implements IWshShortcut.WindowStyle
        Public Property Description As String = "" Implements IWshShortcut.Description
        Public Property IconLocation As String = "" Implements IWshShortcut.IconLocation

        Public Sub Save() Implements IWshShortcut.Save
            ' Missing folders are created before writing, unlike the real Save, which fails when
            ' the shortcut's folder does not exist.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(fullName))
            IO.File.WriteAllLines(fullName, {
                "TargetPath=" & TargetPath, "Arguments=" & Arguments, "WorkingDirectory=" & WorkingDirectory,
                "Hotkey=" & Hotkey, "WindowStyle=" & WindowStyle, "Description=" & Description,
                "IconLocation=" & IconLocation})
        End Sub
    End Class

End Namespace
