''' <summary>
''' Checks Configuration persistence under PROGRAMDATA, which NewProgramData points at a fresh
''' folder so each test starts with no saved settings. Constructing a Configuration alone writes the
''' default profile. Save returns 0 when it writes and 1 when nothing is dirty. DeleteProfile
''' returns -2 for the current profile, -1 for an index out of range, and 0 after it deletes and
''' saves.
''' </summary>
Public Class ConfigurationTests
    <Fact>
    Sub FirstStartWritesDefaultProfileAndLoadReadsBackWhatWasSaved()
        NewProgramData()
        Dim oConfig As New Configuration()
        Dim oRead As New Configuration()
        ' oConfig never called Save, so this default profile was written by the constructor.
        oRead.Load()
        Assert.Equal("Standard-Profil", Assert.Single(oRead.Profiles).ProfileName)

        oConfig.AddProfile("Farbe")
        oConfig.Profiles(1).ArchiveFolder = "Archiv"
        oConfig.Profiles(1).CamScanResolution = 300
        oConfig.CurrentProfileIndex = 1
        oConfig.Language = "English"
        oConfig.ExportFormatLZW = 1
        oConfig.LastWindowPositionX = 10
        oConfig.LastWindowSizeHeight = 600
        Assert.Equal(0, oConfig.Save())
        oRead = New Configuration()
        oRead.Load()
        Assert.Equal({"Standard-Profil", "Farbe"}, oRead.Profiles.Select(Function(p) p.ProfileName))
        Assert.Equal("Archiv", oRead.Profiles(1).ArchiveFolder)
        Assert.Equal(300, oRead.Profiles(1).CamScanResolution)
        Assert.Equal(1, oRead.CurrentProfileIndex)
        Assert.Equal("English", oRead.Language)
        Assert.Equal(1, oRead.ExportFormatLZW)
        Assert.Equal(10, oRead.LastWindowPositionX)
        Assert.Equal(600, oRead.LastWindowSizeHeight)
    End Sub

    <Fact>
    Sub SaveWritesOnlyWhenConfigurationOrAProfileIsDirty()
        NewProgramData()
        Dim oConfig As New Configuration()
        ' The constructor's write left nothing dirty.
        Assert.Equal(1, oConfig.Save())
        ' A change to a profile property marks the configuration dirty as well.
        oConfig.Profiles(0).CamFilter = 1
        Assert.Equal(0, oConfig.Save())
        ' The previous Save cleared the dirty state.
        Assert.Equal(1, oConfig.Save())
        Dim oRead As New Configuration()
        oRead.Load()
        Assert.Equal(1, oRead.Profiles(0).CamFilter)
    End Sub

    <Fact>
    Sub DeleteProfileKeepsTheCurrentOneAndSaves()
        NewProgramData()
        Dim oConfig As New Configuration()
        oConfig.AddProfile("A")
        oConfig.AddProfile("B")
        oConfig.CurrentProfileIndex = 2
        Assert.Equal(0, oConfig.Save())
        ' Index 2 is current; 3 and -1 are out of range for three profiles.
        Assert.Equal(-2, oConfig.DeleteProfile(2))
        Assert.Equal(-1, oConfig.DeleteProfile(3))
        Assert.Equal(-1, oConfig.DeleteProfile(-1))
        ' Removing index 0 moves the current profile from 2 to 1. No Save call follows, so
        ' DeleteProfile wrote this itself.
        Assert.Equal(0, oConfig.DeleteProfile(0))
        Assert.Equal("B", oConfig.Profiles(oConfig.CurrentProfileIndex).ProfileName)
        Dim oRead As New Configuration()
        oRead.Load()
        Assert.Equal({"A", "B"}, oRead.Profiles.Select(Function(p) p.ProfileName))
        Assert.Equal(1, oRead.CurrentProfileIndex)
    End Sub

    <Fact>
    Sub CurrentProfileIndexIsClampedToTheProfiles()
        NewProgramData()
        Dim oConfig As New Configuration()
        oConfig.AddProfile("A")
        ' With two profiles, 5 clamps to 1 and -3 clamps to 0.
        oConfig.CurrentProfileIndex = 5
        Assert.Equal(1, oConfig.CurrentProfileIndex)
        oConfig.CurrentProfileIndex = -3
        Assert.Equal(0, oConfig.CurrentProfileIndex)
    End Sub
End Class
