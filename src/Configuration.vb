Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' Application settings kept in one XML file: window position and size, language, an export option
''' and a list of profiles with the index of the selected one. Every setter raises the dirty flag,
''' and Save writes the file only while that flag is set.
''' </summary>
<Serializable> _
Public Class Configuration
    Private m_iLastWindowPositionX As Integer
    Private m_iLastWindowPositionY As Integer
    Private m_iLastWindowSizeWidth As Integer
    Private m_iLastWindowSizeHeight As Integer
    Private m_strLanguage As String
    ''' <summary>
    ''' Set by each setter and by list changes made here, and cleared after a load or a completed
    ''' write. Save also sets it when any profile reports itself dirty.
    ''' </summary>
    Private m_bDirty As Boolean
    ''' <summary>
    ''' Holds the folder path at first, then the full file path once the constructor appends the
    ''' file name.
    ''' </summary>
    Private m_strConfigPath As String
    ''' <summary>
    ''' Public so that XmlSerializer writes and reads the profiles with the other settings. Adding
    ''' to or removing from this list directly does not set the dirty flag.
    ''' </summary>
    Public Profiles As List(Of Profile)
    Private m_iCurrentProfileIndex As Integer
    'Export Fomat
    Private m_iExportFormatLZW As Integer

    'public setting Properties
    Public Property ExportFormatLZW() As Integer
        Get
            Return m_iExportFormatLZW
        End Get

        Set(Value As Integer)
            m_iExportFormatLZW = Value
            m_bDirty = True
        End Set

    End Property

    Public Property CurrentProfileIndex() As Integer
        Get
            Return m_iCurrentProfileIndex
        End Get

        Set(Value As Integer)
            ' Clamps the value into the list's range. For example, with three profiles a value of
            ' 5 becomes 2 and -1 becomes 0.
            If (Value < 0) Then
                m_iCurrentProfileIndex = 0
            Else If (Value > Profiles.Count - 1) Then
                m_iCurrentProfileIndex = Profiles.Count - 1
            Else
                m_iCurrentProfileIndex = Value
            End If
            m_bDirty = True
        End Set

    End Property

    Public Property LastWindowPositionX() As Integer
        Get
            Return m_iLastWindowPositionX
        End Get

        Set(Value As Integer)
            m_iLastWindowPositionX = Value
            m_bDirty = True
        End Set

    End Property

    Public Property LastWindowPositionY() As Integer
        Get
            Return m_iLastWindowPositionY
        End Get

        Set(Value As Integer)
            m_iLastWindowPositionY = Value
            m_bDirty = True
        End Set

    End Property

    Public Property LastWindowSizeWidth() As Integer
        Get
            Return m_iLastWindowSizeWidth
        End Get

        Set(Value As Integer)
            m_iLastWindowSizeWidth = Value
            m_bDirty = True
        End Set

    End Property

    Public Property LastWindowSizeHeight() As Integer
        Get
            Return m_iLastWindowSizeHeight
        End Get

        Set(Value As Integer)
            m_iLastWindowSizeHeight = Value
            m_bDirty = True
        End Set

    End Property

    Public Property Language() As String
        Get
            Return m_strLanguage
        End Get

        Set(Value As String)
            m_strLanguage = Value
            m_bDirty = True
        End Set

    End Property


    ''' <summary>
    ''' Starts from built-in defaults, then makes sure the settings folder under ProgramData exists.
    ''' A failure to create that folder is ignored here.
    ''' </summary>
    Public Sub New()
        'Default Values setzen
        m_iLastWindowPositionX = 0
        m_iLastWindowPositionY = 0
        m_iLastWindowSizeWidth = 500
        m_iLastWindowSizeHeight = 800
        m_iExportFormatLZW = 0
        m_strLanguage = "German"
        Profiles = New List(Of Profile)()
        m_bDirty = False
        m_iCurrentProfileIndex = 0

        'Configuration laden Programdata Pfad überprüfen, anlegen
        m_strConfigPath = System.Environment.GetEnvironmentVariable("PROGRAMDATA") & "\ZenreDex"
        If (IO.Directory.Exists(m_strConfigPath) = False) Then
            Try
                IO.Directory.CreateDirectory(m_strConfigPath)
            Catch ex As Exception
            End Try

        End If
        ' From here on the field holds the file path that Load and Save use.
        m_strConfigPath = m_strConfigPath & "\configuration.xml"
        ' On first run the file is absent, so one default profile is added and written at once.
        ' When the file exists, the profile list stays empty until Load is called.
        If (IO.File.Exists(m_strConfigPath) = False) Then
            ' default values save...
            Profiles.Add(New Profile())
            ' A new Profile is not dirty, so the flag is set by hand to make Save write.
            m_bDirty = True
            Me.Save()
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 after reading the file. Returns -1 when the file does not exist, and the current
    ''' values then stay untouched.
    ''' </summary>
    Public Function Load() As Integer
        Dim iReturnValue As Integer
        iReturnValue = -1
        If (IO.File.Exists(m_strConfigPath) = True) Then
            ' load the object storage items
            Dim serializer As New XmlSerializer(Me.GetType)

            ' read the configuration file
            Using tr As New XmlTextReader(m_strConfigPath)
                ' Prohibit makes the reader throw on a document that contains a DTD.
                tr.DtdProcessing = DtdProcessing.Prohibit
                Profiles.Clear()
                ' The serializer builds a separate Configuration and fills it through its public
                ' members. Its values are then copied into this instance, so existing references
                ' to this object stay valid.
                Dim anotherObject As Configuration = DirectCast(serializer.Deserialize(tr), Configuration)
                'merge changes to current configuartion
                Me.CloneFrom(anotherObject)
                ' The loaded state counts as unchanged from here on.
                m_bDirty = False
            End Using
            iReturnValue = 0
        End If
        Return iReturnValue
    End Function

    ''' <summary>
    ''' Copies each setting field and takes over the other object's profile instances themselves.
    ''' </summary>
    Private Sub CloneFrom(ByRef aObject As Configuration)
        m_strLanguage = aObject.m_strLanguage
        m_strConfigPath = aObject.m_strConfigPath
        m_iLastWindowPositionX = aObject.m_iLastWindowPositionX
        m_iLastWindowPositionY = aObject.m_iLastWindowPositionY
        m_iLastWindowSizeWidth = aObject.m_iLastWindowSizeWidth
        m_iLastWindowSizeHeight = aObject.m_iLastWindowSizeHeight
        m_iExportFormatLZW = aObject.m_iExportFormatLZW
        Profiles.Clear()
        For Each newProfile As Profile In aObject.Profiles
            ' Deserialization set each profile's values through its setters, which flagged the
            ' profile dirty. Without this reset the next Save would rewrite an unchanged file.
            newProfile.ResetDirtyFlag()
            Profiles.Add(newProfile)
        Next
        m_iCurrentProfileIndex = aObject.m_iCurrentProfileIndex
    End Sub

    ''' <summary>
    ''' Returns 0 after writing the file, and 1 when neither this object nor any profile has
    ''' changes.
    ''' </summary>
    Public Function Save() As Integer
        Dim iReturnValue As Integer
        iReturnValue = -1

        ' check if configuration is dirty
        For Each p In Profiles
            If (p.IsDirty = True) Then
                m_bDirty = True
                Exit For
            End If
        Next
        If (m_bDirty = True) Then
            ' save to default place in files
            Dim serializer1 As New XmlSerializer(Me.GetType)
            ' Overwrites the file with indented UTF-16 XML.
            Using xmlWriter As New XmlTextWriter(m_strConfigPath, UnicodeEncoding.Unicode)
                xmlWriter.Formatting = Formatting.Indented
                serializer1.Serialize(xmlWriter, Me)
                xmlWriter.Flush()
                xmlWriter.Close()
            End Using
            ' Both levels of dirty flag are cleared only after the write completes, so an
            ' exception from the serializer leaves them set.
            m_bDirty = False
            For Each p In Profiles
                p.ResetDirtyFlag()
            Next
            'set access rights to everyone
            Try
                ' Only PlatformNotSupportedException is caught. Any other error while changing the
                ' rights reaches the caller after the file has already been written.
                Dim oSecur As System.Security.AccessControl.FileSecurity
                oSecur = IO.File.GetAccessControl(Me.m_strConfigPath)
                ' WorldSid is the well-known Everyone group, so other accounts on the machine can
                ' rewrite the shared file.
                Dim sid As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.WorldSid, Nothing)
                Dim rule As System.Security.AccessControl.FileSystemAccessRule
                rule = New System.Security.AccessControl.FileSystemAccessRule(sid, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)
                oSecur.AddAccessRule(rule)
                Dim fi As New FileInfo(m_strConfigPath)
                fi.SetAccessControl(oSecur)
            Catch ex As PlatformNotSupportedException
                'platform can't set access rights
            End Try

            iReturnValue = 0
        Else
            'is not dirty
            iReturnValue = 1
        End If
        Return iReturnValue
    End Function

    ''' <summary>
    ''' Setting the name makes the new profile dirty, and that is what makes the following Save
    ''' write it. Always returns 0.
    ''' </summary>
    Public Function AddProfile(ByVal strProfilename As String) As Integer
        Dim iReturnValue As Integer
        iReturnValue = -1
        Dim newProfile As Profile
        newProfile = New Profile()
        newProfile.ProfileName = strProfilename
        Profiles.Add(newProfile)
        Me.Save()
        iReturnValue = 0
        Return iReturnValue
    End Function

    ''' <summary>
    ''' Returns -1 for an index outside the list, -2 for the selected profile, and 0 after removing
    ''' the profile and saving.
    ''' </summary>
    Public Function DeleteProfile(ByVal iProfileIndex As Integer) As Integer
        Dim iReturnValue As Integer
        iReturnValue = -1
        If (iProfileIndex >= 0 And iProfileIndex <= Profiles.Count - 1) Then
            If (iProfileIndex = Me.m_iCurrentProfileIndex) Then
                ' cant be deleted
                iReturnValue = -2
            Else
                Me.Profiles.RemoveAt(iProfileIndex)
                ' Keeps the selection on the same profile. For example, with the selection at 3,
                ' deleting index 1 moves it to 2.
                If (iProfileIndex < Me.m_iCurrentProfileIndex) Then Me.m_iCurrentProfileIndex -= 1
                m_bDirty = True
                Me.Save()
                'default return value
                iReturnValue = 0
            End If
        End If
        Return iReturnValue
    End Function
End Class
