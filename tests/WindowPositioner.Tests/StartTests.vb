''' <summary>Start and opening the settings, through the settings form as Sub Main starts it.</summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheButtonAndHidesTheSettingsOnANewFolder()
        OnUi(Sub()
                 Dim home As String = NewConfigHome()
                 ' NewConfigHome creates the folder; deleting it makes the start responsible for
                 ' creating it again.
                 IO.Directory.Delete(home)
                 Dim form As SettingsForm = StartProgram(home)
                 Assert.True(IO.Directory.Exists(home))
                 Assert.True(FloatingButton().Visible)
                 ' After its load, the settings form hides itself and only the button stays
                 ' visible.
                 Assert.False(form.Visible)
                 Assert.False(form.Scale.IsWaiting)
             End Sub)
    End Sub

    <Fact>
    Public Sub RightClickOpensTheSettingsWithTheSavedRows()
        OnUi(Sub()
                 Dim home As String = NewConfigHome()
                 ' The first start is needed to learn the main file's path for this home.
                 Dim form As SettingsForm = StartProgram(home)
                 WriteSettings(MainFile(form), "BL,AutoWait=ON",
                               "ST,AreaName00=row", "ST,ShortCutKey00=", "ST,SizeX00=0", "ST,SizeY00=0", "ST,PosX00=99999", "ST,PosY00=99999", "ST,ProcessName00=")
                 ' Both forms are disposed by hand so the next start reads the file just written.
                 form.Dispose()
                 FloatingButton().Dispose()
                 form = StartProgram(home)
                 ' AutoWait=ON from the file puts the program into standby at load.
                 Assert.True(form.Scale.IsWaiting)
                 ClickOn(FloatingButton().ButtonRun, 3)
                 Assert.True(WaitUntil(Function() form.Visible))
                 Assert.True(form.CheckBoxAutoWait.Checked)
                 Dim row As DataGridViewRow = form.DataGridViewSettingArea.Rows.Cast(Of DataGridViewRow)().Single()
                 ' Size 0,0 and place 99999,99999 show as " - "; the remaining columns show their
                 ' fixed texts.
                 Assert.Equal({"row", " - ", " - ", "なし", "デフォルト", "削除"}, row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))
             End Sub)
    End Sub

End Class
