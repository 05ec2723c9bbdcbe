''' <summary>
''' Holds the settings of one named profile: archive, export and backup folders, a named pipe name,
''' and integer scanner and archive options. Each setter marks the instance dirty. The owner reads
''' that flag through IsDirty and clears it with ResetDirtyFlag, so it can tell whether anything
''' changed since the last save or load. The values are exposed as public read/write properties,
''' which is what XmlSerializer uses to write and restore a profile inside the configuration file.
''' </summary>
<Serializable> _
Public Class Profile
    Private m_strProfileName As String
    Private m_strArchiveFolder As String
    Private m_strExportFolder As String
    Private m_strBackupFolder As String
    Private m_strNamedPipeName As String
    'Scan Settings
    Private m_iCamColormode As Integer
    Private m_iCamScanResolution As Integer
    Private m_iCamBrightness As Integer
    Private m_iCamAutoCrop As Integer
    Private m_iCamLaser As Integer
    Private m_iCamLED As Integer
    Private m_iCamFilter As Integer
    Private m_iArchiveFormat As Integer
    'Internal Variables
    Private m_bDirty As Boolean

    'public get/set Properties
    Public Property ProfileName() As String
        Get
            Return m_strProfileName
        End Get

        Set(Value As String)
            ' Every setter marks the profile dirty, even when the new value equals the old one.
            m_strProfileName = Value
            m_bDirty = True
        End Set
        
    End Property

    Public Property ArchiveFolder() As String
        Get
            Return m_strArchiveFolder
        End Get

        Set(Value As String)
            m_strArchiveFolder = Value
            m_bDirty = True
        End Set
        
    End Property

    Public Property ExportFolder() As String
        Get
            Return m_strExportFolder
        End Get

        Set(Value As String)
            m_strExportFolder = Value
            m_bDirty = True
        End Set
        
    End Property

    Public Property BackupFolder() As String
        Get
            Return m_strBackupFolder
        End Get

        Set(Value As String)
            m_strBackupFolder = Value
            m_bDirty = True
        End Set
        
    End Property

    Public Property NamedPipeName() As String
        Get
            Return m_strNamedPipeName
        End Get

        Set(Value As String)
            m_strNamedPipeName = Value
            m_bDirty = True
        End Set
        
    End Property

    Public Property CamColormode() As Integer
        Get
            Return m_iCamColormode
        End Get

        Set(value As Integer)
            m_iCamColormode = value
            m_bDirty = True
        End Set

    End Property

    Public Property CamScanResolution() As Integer
        Get
            Return m_iCamScanResolution
        End Get

        Set(value As Integer)
            m_iCamScanResolution = value
            m_bDirty = True
        End Set

    End Property

    Public Property CamBrightness() As Integer
        Get
            Return m_iCamBrightness
        End Get

        Set(value As Integer)
            m_iCamBrightness = value
            m_bDirty = True
        End Set

    End Property

    Public Property CamAutoCrop() As Integer
        Get
            Return m_iCamAutoCrop
        End Get

        Set(value As Integer)
            m_iCamAutoCrop = value
            m_bDirty = True
        End Set

    End Property

    Public Property CamLaser() As Integer
        Get
            Return m_iCamLaser
        End Get

        Set(value As Integer)
            m_iCamLaser = value
            m_bDirty = True
        End Set

    End Property

    Public Property CamLED() As Integer
        Get
            Return m_iCamLED
        End Get

        Set(value As Integer)
            m_iCamLED = value
            m_bDirty = True
        End Set

    End Property

    Public Property CamFilter() As Integer
        Get
            Return m_iCamFilter
        End Get

        Set(value As Integer)
            m_iCamFilter = value
            m_bDirty = True
        End Set

    End Property

    Public Property ArchiveFormat() As Integer
        Get
            Return m_iArchiveFormat
        End Get

        Set(value As Integer)
            m_iArchiveFormat = value
            m_bDirty = True
        End Set

    End Property

    ''' <summary>
    ''' Defaults for a new profile. The folder paths come from the current user's temp and desktop
    ''' folders, so they differ between accounts.
    ''' </summary>
    Public Sub New()
        m_strProfileName = "Standard-Profil"
        m_strNamedPipeName = "NamedPipeTest"
        m_strExportFolder = My.Computer.FileSystem.SpecialDirectories.Temp & "\ZenreDex"
        m_strArchiveFolder = My.Computer.FileSystem.SpecialDirectories.Desktop & "\ZenreDex_Archive"
        m_strBackupFolder = My.Computer.FileSystem.SpecialDirectories.Desktop & "\ZenreDex_Backup"
        'Set Scan Default values
        m_iCamColormode = 2
        m_iCamScanResolution = 200 '200dpi
        m_iCamBrightness = &H10000
        m_iCamAutoCrop = 1 'on
        m_iCamLaser = 1 'on
        m_iCamLED = 1 'on
        m_iCamFilter = 0 'off
        m_iArchiveFormat = 0
        ' The fields are assigned directly rather than through the setters, so a newly built
        ' profile stays clean and creating one does not by itself cause a write.
        m_bDirty = False
    End Sub

    ''' <summary>
    ''' Read by the owner before saving, to decide whether the file needs rewriting.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return m_bDirty
        End Get
    End Property

    ''' <summary>
    ''' The owner calls this after a write and after loading, because loading assigns values through
    ''' the setters and would otherwise leave every profile flagged.
    ''' </summary>
    Public Sub ResetDirtyFlag()
        m_bDirty = False
    End Sub

End Class
