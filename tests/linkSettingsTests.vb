''' <summary>
''' Checks the linkSettings store, giving each test its own GUID-named temporary folder so no
''' settings file is shared: a new store already holds DEBUG/ON as "0"; a saved value is read back
''' directly, through a named fallback section when the asked section lacks it, and by a second
''' store after loadSettings; a missing key or section reads as ""; and after deleteSettingsFile,
''' reads are empty and saveSetting writes no file.
''' </summary>
Public Class linkSettingsTests

    Private Function newFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "linkSettings_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub NewStoreHoldsDebugOff()
        Dim store As New linkSettings.linkSettings(newFolder(), "test.ini")
        Assert.Equal("0", store.getSetting("DEBUG", "ON"))
    End Sub

    <Fact>
    Public Sub SavedValueIsReadBackAndDefaultSectionIsTheFallback()
        Dim folder = newFolder()
        Dim store As New linkSettings.linkSettings(folder, "test.ini")
        store.saveSetting("LINK", "HOST", "online.example")
        Assert.Equal("online.example", store.getSetting("LINK", "HOST"))
        Assert.Equal("online.example", store.getSetting("OTHER", "HOST", "LINK"))
        Assert.Equal("", store.getSetting("LINK", "MISSING", "DEBUG"))
        Assert.Equal("", store.getSetting("OTHER", "HOST"))

        Dim again As New linkSettings.linkSettings(folder, "test.ini")
        again.loadSettings()
        Assert.Equal("online.example", again.getSetting("LINK", "HOST"))
    End Sub

    <Fact>
    Public Sub DeletedStoreReadsEmptyAndSavesNothing()
        Dim folder = newFolder()
        Dim store As New linkSettings.linkSettings(folder, "test.ini")
        store.deleteSettingsFile()
        Assert.Equal("", store.getSetting("DEBUG", "ON"))
        store.saveSetting("LINK", "HOST", "x")
        Assert.False(File.Exists(folder & "\test.ini"))
    End Sub

End Class
