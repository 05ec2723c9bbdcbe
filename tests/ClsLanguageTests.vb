''' <summary>
''' Checks ClsLanguage against .lng files written as UTF-16 into fresh temporary folders. The files
''' hold "KEY : text" lines. A shared download folder under CommonApplicationData is read before the
''' local folder when a language loads. That folder outlives each test, so tests that write there
''' clear it with CleanUpDownloadedLngFiles. The server language list comes from whatever a
''' QueryServerLanguageList handler adds.
''' </summary>
Public Class ClsLanguageTests
    ''' <summary>
    ''' This is the location ClsLanguage reads for downloaded files; it is machine-wide, not per
    ''' test.
    ''' </summary>
    Private ReadOnly m_strDownloadFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Telratro/Sceye6th"

    Private Shared Sub WriteLng(ByVal strFolder As String, ByVal strLanguage As String, ByVal strText As String)
        File.WriteAllText(Path.Combine(strFolder, strLanguage & ".lng"), strText, Text.Encoding.Unicode)
    End Sub

    <Fact>
    Sub LoadLanguageFindsKeysWhateverTheirCase()
        Dim strFolder As String = NewFolder()
        ' The value is everything after the first " : ", so "Hinzufügen: neu" keeps its own colon;
        ' the blank line must not disturb parsing.
        WriteLng(strFolder, "German", "Title : Profile" & vbCrLf & vbCrLf & "Add : Hinzufügen: neu")
        Dim oLanguage As New ClsLanguage(strFolder)
        oLanguage.LoadLanguage("German")
        Assert.Equal("German", oLanguage.GetCurrentLanguageName)
        Assert.Equal("Profile", oLanguage.GetText("TITLE"))
        Assert.Equal("Hinzufügen: neu", oLanguage.GetText("add", "Add"))
        Assert.Equal("Default", oLanguage.GetText("MISSING", "Default"))
    End Sub

    <Fact>
    Sub UnknownLanguageFallsBackToEnglish()
        Dim strFolder As String = NewFolder()
        WriteLng(strFolder, "English", "TITLE : Profiles")
        Dim oLanguage As New ClsLanguage(strFolder)
        ' There is no Klingon.lng, so English.lng is loaded and reported as the current language.
        oLanguage.LoadLanguage("Klingon")
        Assert.Equal("English", oLanguage.GetCurrentLanguageName)
        Assert.Equal("Profiles", oLanguage.GetText("TITLE"))
    End Sub

    <Fact>
    Sub DownloadedFileIsTakenFirstUntilCleanedUp()
        Dim strFolder As String = NewFolder()
        WriteLng(strFolder, "German", "TITLE : Lokal")
        Dim oLanguage As New ClsLanguage(strFolder)
        ' The file is written after construction, so the download folder is read at load time, not
        ' by the constructor.
        WriteLng(m_strDownloadFolder, "German", "TITLE : Heruntergeladen")
        oLanguage.LoadLanguage("German")
        Assert.Equal("Heruntergeladen", oLanguage.GetText("TITLE"))
        ' After it returns True the folder is empty, and the next load falls back to the local
        ' file.
        Assert.True(oLanguage.CleanUpDownloadedLngFiles())
        Assert.Empty(Directory.GetFileSystemEntries(m_strDownloadFolder))
        oLanguage.LoadLanguage("German")
        Assert.Equal("Lokal", oLanguage.GetText("TITLE"))
    End Sub

    <Fact>
    Sub LocalLanguageListNamesBothFoldersOnceSortedAndLoadsAgain()
        Dim strFolder As String = NewFolder()
        Dim oLanguage As New ClsLanguage(strFolder)
        oLanguage.CleanUpDownloadedLngFiles()
        WriteLng(strFolder, "German", "TITLE : Profile")
        WriteLng(strFolder, "English", "")
        WriteLng(m_strDownloadFolder, "English", "")
        WriteLng(m_strDownloadFolder, "Danish", "")
        ' Names from both folders are lowercased, merged so "english" appears once, and sorted.
        Assert.Equal({"danish", "english", "german"}, oLanguage.GetLocalLanguageList())
        oLanguage.LoadLanguage("german")
        Assert.Equal("Profile", oLanguage.GetText("TITLE"))
        ' In this run, an instance built without a folder lists only the two downloaded files.
        Assert.Equal({"danish", "english"}, New ClsLanguage().GetLocalLanguageList())
        oLanguage.CleanUpDownloadedLngFiles()
    End Sub

    <Fact>
    Sub MissingKeyIsWrittenToNewLngFileWhenGenerating()
        Dim strFolder As String = NewFolder()
        WriteLng(strFolder, "English", "TITLE : Profiles")
        Dim oLanguage As New ClsLanguage(strFolder)
        oLanguage.LoadLanguage("English")
        ' While the flag is set, GetText appends each key the loaded file lacks to
        ' "<Language>_new.lng" with empty text. TITLE is found, so only "Missing : " is written.
        oLanguage.m_bGenerateLngFile = True
        oLanguage.GetText("TITLE")
        oLanguage.GetText("Missing")
        Assert.Equal({"Missing : "}, File.ReadAllLines(Path.Combine(strFolder, "English_new.lng"), Text.Encoding.Unicode))
    End Sub

    Private WithEvents m_oServerLanguage As ClsLanguage

    ''' <summary>
    ''' The list is passed ByRef, and the handler fills the one the class then returns.
    ''' </summary>
    Private Sub m_oServerLanguage_QueryServerLanguageList(ByRef aList As List(Of String)) Handles m_oServerLanguage.QueryServerLanguageList
        aList.Add("french")
    End Sub

    <Fact>
    Sub ServerLanguageListIsWhatTheHandlerGives()
        m_oServerLanguage = New ClsLanguage(NewFolder())
        Assert.Equal({"french"}, m_oServerLanguage.GetServerLanguageList())
    End Sub
End Class
