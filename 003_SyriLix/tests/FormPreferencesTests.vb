Imports Xunit

Public Class FormPreferencesTests

    Private ReadOnly ListFile As String

    ' Each test gets its own application-data and settings folders.
    Public Sub New()
        ' A fresh random folder under the temp path means no list file or saved settings carry
        ' over from another test.
        Dim home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(home, "config"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(home, "data"))
        ' On Unix, .NET resolves ApplicationData from XDG_CONFIG_HOME, so this path is built only
        ' after the variables are set.
        ListFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "IREdits", "selectedEditslist.txt")
    End Sub

    Private Shared Function Shown() As SyriLix.FormPreferences
        Dim form As New SyriLix.FormPreferences()
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub BoxesFollowTheSavedList()
        Directory.CreateDirectory(Path.GetDirectoryName(ListFile))
        ' The test expects IR01A's 0 to clear box 0 and IR05's 1 to set box 6. It expects box 2,
        ' whose entry has 7, to end up checked, and box 1 to stay unchecked though no line here
        ' names it.
        File.WriteAllLines(ListFile, {"SEER IR01A: 0", "SEER IR05 : 1", "SEER IR02 : 7"})
        Dim form As SyriLix.FormPreferences = Shown()
        Assert.False(form._EditsToRun_0.Checked)
        Assert.True(form._EditsToRun_6.Checked)
        Assert.True(form._EditsToRun_2.Checked)
        Assert.False(form._EditsToRun_1.Checked)
        form.Close()
    End Sub

    <Fact>
    Public Sub OKWritesTheListAndSavesIRPreferances()
        ' Starting from False lets the final assertion show that OK stored True.
        SyriLix.My.MySettings.Default.IRPreferances = False
        Dim form As SyriLix.FormPreferences = Shown()
        ' With no saved list, every box starts checked.
        Assert.All(form.EditsToRun.Cast(Of System.Windows.Forms.CheckBox)(), Sub(box) Assert.True(box.Checked))
        form._EditsToRun_6.Checked = False
        form.CmdOK.PerformClick()

        Dim lines As String() = File.ReadAllLines(ListFile)
        Assert.Equal(24, lines.Length)
        Assert.Equal({"SEER IR01 : 1", "SEER IR01A: 1"}, lines.Take(2))
        Assert.Equal("SEER IR05 : 0", lines(7))
        Assert.Equal({"SEER IR16B: 1", "NPCR IR01 : 1"}, lines.Skip(22))
        Assert.True(form.IsDisposed)
        ' Reload rereads the persisted settings, so the check sees what was saved rather than only
        ' the in-memory value.
        SyriLix.My.MySettings.Default.Reload()
        Assert.True(SyriLix.My.MySettings.Default.IRPreferances)
    End Sub

    <Fact>
    Public Sub CancelWritesNothing()
        Dim form As SyriLix.FormPreferences = Shown()
        form.CmdCancel.PerformClick()
        Assert.True(form.IsDisposed)
        Assert.False(File.Exists(ListFile))
    End Sub

End Class
