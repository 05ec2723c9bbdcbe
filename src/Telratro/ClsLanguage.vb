Imports System.IO

Namespace Telratro
''' <summary>
''' Loads a language file into a dictionary and serves texts by key. It searches a shared folder
''' under CommonApplicationData before the configured language folder, and it lists the languages
''' found in both places.
''' </summary>
Public Class ClsLanguage

    ''' <summary>
    ''' The folder given to the constructor, or the shared folder when none is given. WriteToLngFile
    ''' also writes here.
    ''' </summary>
    Private m_strLanguageFileFolder As String
    Private m_strSelectedLanguage As String
    ''' <summary>
    ''' A file in this shared folder takes precedence over one for the same language in the language
    ''' folder. CleanUpDownloadedLngFiles empties this folder.
    ''' </summary>
    Private m_strAlternativePath As String
    Private m_iSerialNumber As Integer
    Private m_iCamType As Integer
    ''' <summary>
    ''' Keys are stored trimmed and upper-cased, so GetText upper-cases its lookup key to match.
    ''' </summary>
    Public m_LanguageDictionary As Dictionary(Of String, String)
    Event Info(ByVal InfoString As String)
    ''' <summary>
    ''' Handlers fill the list that is passed by reference.
    ''' </summary>
    Event QueryServerLanguageList(ByRef aList As List(Of String))

    ''' <summary>
    ''' When True, keys missing from the dictionary are appended to a separate file.
    ''' </summary>
    Public m_bGenerateLngFile As Boolean

    Public Sub SetProgData(iSerialNumber As Integer, iCamType As Integer)

        m_iSerialNumber = iSerialNumber
        m_iCamType = iCamType

    End Sub

#Region "Properties"
    Public ReadOnly Property GetCurrentLanguageName() As String
        Get
            Return m_strSelectedLanguage
        End Get
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Deletes the shared folder with its contents and creates it again empty. Returns True when
    ''' the delete step did not throw, which includes the case where the folder was absent. A
    ''' failure to recreate the folder does not change the result.
    ''' </summary>
    Public Function CleanUpDownloadedLngFiles() As Boolean
        Dim bReturnValue As Boolean

        bReturnValue = False

        Try
            ' remove all files

            If IO.Directory.Exists(m_strAlternativePath) Then
                IO.Directory.Delete(m_strAlternativePath, True)
            End If
            bReturnValue = True
        Catch ex As Exception

        End Try
        Try
            IO.Directory.CreateDirectory(m_strAlternativePath)
        Catch ex As Exception

        End Try

        Return bReturnValue
    End Function

    Public Function UpdateLanguage(ByVal strLanguage As String) As Integer
        Dim iReturnValue As Integer
        iReturnValue = -1
        Return iReturnValue
    End Function

    ''' <summary>
    ''' A matching file in the shared folder wins. Otherwise the language folder's path is returned
    ''' whether or not the file exists there, and LoadLanguageFile checks that.
    ''' </summary>
    Private Function GetLanguagePath(strSelectedLanguage As String) As String
        Dim strReturnPath As String = ""


        If IO.File.Exists(GetLngFile(m_strAlternativePath, strSelectedLanguage)) Then
            strReturnPath = GetLngFile(m_strAlternativePath, strSelectedLanguage)
        Else
            strReturnPath = GetLngFile(m_strLanguageFileFolder, strSelectedLanguage)
        End If
        Return strReturnPath

    End Function

    'the folder's language file, whatever the case of its name
    Private Function GetLngFile(ByVal strFolder As String, ByVal strLanguage As String) As String
        ' This path is returned unchanged when the folder is missing or holds no matching file.
        Dim strReturnPath As String = strFolder & "\" & strLanguage & ".lng"
        If IO.Directory.Exists(strFolder) Then
            For Each strFile As String In IO.Directory.GetFiles(strFolder, "*.lng")
                ' The comparison ignores case, so asking for english finds English.lng and returns
                ' that file's real path.
                If (String.Compare(GetFilenameOnly(strFile), strLanguage & ".lng", True) = 0) Then
                    strReturnPath = strFile
                End If
            Next
        End If
        Return strReturnPath
    End Function

    ''' <summary>
    ''' When the file is missing this returns False without clearing the dictionary, so earlier
    ''' texts stay in place.
    ''' </summary>
    Private Function LoadLanguageFile() As Boolean
        Dim bSuccess As Boolean = False

        'find the correct filepath
        Dim strCurrentLanguageFilePath As String = GetLanguagePath(m_strSelectedLanguage)

        'load the language file
        Dim iCount As Integer
        Dim iPos As Integer
        Dim strArray(1) As String
        If (IO.File.Exists(strCurrentLanguageFilePath) = True) Then
            'Parse the language file
            m_LanguageDictionary.Clear()

            ' Encoding.Unicode is UTF-16, the same encoding WriteToLngFile uses.
            Using oSr As New StreamReader(strCurrentLanguageFilePath, System.Text.Encoding.Unicode)
                While Not (oSr.EndOfStream)
                    Dim strline As String = oSr.ReadLine
                    If (strline.Length > 0) Then
                        iPos = 0
                        If (strline.Contains(":")) Then
                            ' Only the first colon splits the line, so 'Time : 10:30' gives key
                            ' TIME and value 10:30. Lines without a colon are skipped.
                            iPos = strline.IndexOf(":")
                            strArray(0) = strline.Substring(0, iPos)
                            strArray(1) = strline.Substring(iPos + 1)
                            Try
                                ' A duplicate key makes Add throw. The first value is kept, and
                                ' the duplicate is reported in a message box without stopping the
                                ' load.
                                m_LanguageDictionary.Add(strArray(0).Trim.ToUpper(), strArray(1).Trim())
                            Catch ex As Exception
                                MsgBox("Error reading lng file:" & " " & strArray(0) & vbNewLine & ex.Message)
                            End Try

                        End If
                        ' Counts every non-empty line, including those without a colon, so the
                        ' reported count can exceed the number of entries.
                        iCount += 1
                    End If
                End While
                oSr.Close()
            End Using
            RaiseEvent Info("language file loaded: " & strCurrentLanguageFilePath & " (" & iCount & " entries)")
            bSuccess = True
        Else
            'language file not found
            RaiseEvent Info("language file not found: " & strCurrentLanguageFilePath)
        End If
        Return bSuccess

    End Function

    ''' <summary>
    ''' Falls back to English when the requested file is missing. If that file is missing too, the
    ''' selected name stays English and the dictionary keeps its earlier contents.
    ''' </summary>
    Public Sub LoadLanguage(ByVal LanguageName As String)
        Dim bSuccess As Boolean

        m_strSelectedLanguage = LanguageName

        bSuccess = LoadLanguageFile()
        If Not (bSuccess) Then
            'default tu english
            m_strSelectedLanguage = "English"
            bSuccess = LoadLanguageFile()
        End If

    End Sub

    Public Function GetText(ByVal TextKey As String, Optional ByVal strDefault As String = "") As String
        Dim strReturnValue As String
        strReturnValue = ""
        Dim strTextValue As String
        strTextValue = Nothing
        ' Both the stored keys and the requested key are upper-cased, so lookups ignore case.
        If (m_LanguageDictionary.TryGetValue(TextKey.ToUpper(), strTextValue)) Then
            strReturnValue = m_LanguageDictionary(TextKey.ToUpper)
        Else
            RaiseEvent Info("language file entry not found: " & TextKey)
            If Me.m_bGenerateLngFile = True Then
                Me.WriteToLngFile(TextKey)
            End If
            ' A missing key yields the caller's default, which is an empty string unless one is
            ' given.
            strReturnValue = strDefault
        End If

        Return strReturnValue
    End Function

    Private Sub WriteToLngFile(ByVal strTextKey As String)
        ' Missing keys go to a file in the language folder, named after the language with _new
        ' added.
        Dim strCurrentLanguageFilePath As String = m_strLanguageFileFolder & "\" & m_strSelectedLanguage & "_new" & ".lng"

        Dim oSWo As New StreamWriter(strCurrentLanguageFilePath, True, System.Text.Encoding.Unicode)
        ' Writes the key as given, with an empty value after the colon, in the line format
        ' LoadLanguageFile parses.
        oSWo.WriteLine(strTextKey & " : ")
        oSWo.Close()
    End Sub

#End Region

#Region "Constructors"


    ''' <summary>
    ''' The shared folder serves as both search locations and is created if missing. A failure to
    ''' create it throws out of the constructor.
    ''' </summary>
    Public Sub New()
        ' if we define no language path we use the default alternative path
        m_LanguageDictionary = New Dictionary(Of String, String)
        m_strAlternativePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Telratro\Sceye6th"
        m_strLanguageFileFolder = m_strAlternativePath
        If IO.Directory.Exists(m_strAlternativePath) = False Then
            IO.Directory.CreateDirectory(m_strAlternativePath)
        End If
    End Sub

    ''' <summary>
    ''' The given folder is stored as it is and is not created here. Only the shared folder is
    ''' created.
    ''' </summary>
    Public Sub New(LanguageFileFolder As String)
        m_strLanguageFileFolder = LanguageFileFolder
        m_LanguageDictionary = New Dictionary(Of String, String)
        m_strAlternativePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\Telratro\Sceye6th"
        If IO.Directory.Exists(m_strAlternativePath) = False Then
            IO.Directory.CreateDirectory(m_strAlternativePath)
        End If
    End Sub

#End Region

#Region "Language List"
    ''' <summary>
    ''' Names are lower-cased with .lng removed and merged from both folders without duplicates,
    ''' then sorted. For example, German.lng in one folder and german.lng in the other give a single
    ''' entry, german.
    ''' </summary>
    Public Function GetLocalLanguageList() As List(Of String)

        Dim LanguageNames As New List(Of String)

        For Each filen As String In System.IO.Directory.GetFiles(m_strLanguageFileFolder, "*.lng")
            Dim file As String = GetFilenameOnly(filen)
            If (file.Trim.Length > 0) Then
                file = file.ToLower()
                file = file.Replace(".lng", "")
                If Not LanguageNames.Contains(file) Then
                    LanguageNames.Add(file)
                End If
            End If
        Next
        Dim filen1 As String
        If (IO.Directory.Exists(m_strAlternativePath)) Then
            For Each filen1 In System.IO.Directory.GetFiles(m_strAlternativePath, "*.lng")
                Dim file As String = GetFilenameOnly(filen1)
                If (file.Trim.Length > 0) Then
                    file = file.ToLower()
                    file = file.Replace(".lng", "")
                    If Not LanguageNames.Contains(file) Then
                        LanguageNames.Add(file)
                    End If
                End If
            Next
        End If
        LanguageNames.Sort()
        Return LanguageNames

    End Function

    ''' <summary>
    ''' Returns an empty list when no handler is attached. Otherwise it returns whatever the
    ''' handlers added.
    ''' </summary>
    Public Function GetServerLanguageList() As List(Of String)
        Dim aList As New List(Of String)

        RaiseEvent QueryServerLanguageList(aList)

        Return aList

    End Function

    ''' <summary>
    ''' Returns the part after the last separator. It returns an empty string when the path has no
    ''' separator or ends with one, and GetLocalLanguageList skips such empty names.
    ''' </summary>
    Private Function GetFilenameOnly(ByVal strFullFilename As String) As String
        Dim strReturnValue As String = ""
        If strFullFilename.Contains(IO.Path.DirectorySeparatorChar) Then
            Dim iLastpos As Integer = strFullFilename.LastIndexOf(IO.Path.DirectorySeparatorChar)
            If iLastpos + 1 < strFullFilename.Length Then
                strReturnValue = strFullFilename.Substring(iLastpos + 1)
            End If
        End If

        Return strReturnValue

    End Function

#End Region

End Class
End Namespace
