''' <summary>
''' Checks the settings store through its public calls: construction creates the database file,
''' saved values survive a fresh instance, re-saving a key overwrites it, and unknown keys read as
''' Nothing.
''' </summary>
Public Class UserSettingsDatabaseTests
    ' The store is user_data.db beside the running executable: here, the test host's.
    Private ReadOnly databaseFilePath As String =
        Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "user_data.db")

    <Fact>
    Public Sub OpeningCreatesTheFileOnceAndSettingsOutliveARestart()
        ' Deleting first means the existence check proves the constructor creates the file.
        File.Delete(databaseFilePath)
        Dim store As New Adblockr.UserSettingsDatabase()
        Assert.True(File.Exists(databaseFilePath))
        store.SaveSetting("theme", "dark")

        ' A new instance must read the value back from the file, not from the first object.
        Assert.Equal("dark", New Adblockr.UserSettingsDatabase().GetSetting("theme"))
    End Sub

    <Fact>
    Public Sub SavingAKeyAgainReplacesItsValue()
        Dim store As New Adblockr.UserSettingsDatabase()
        store.SaveSetting("volume", "3")
        store.SaveSetting("volume", "7")

        Assert.Equal("7", store.GetSetting("volume"))
    End Sub

    <Fact>
    Public Sub AnUnknownKeyGivesNothing()
        Assert.Null(New Adblockr.UserSettingsDatabase().GetSetting("never-saved"))
    End Sub
End Class
