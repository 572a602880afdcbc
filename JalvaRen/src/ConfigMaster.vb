Imports System.Configuration
''' <summary>
''' Holds one in-memory copy of eight appSettings entries from the executable's config file. The
''' constructor fills in missing keys with defaults and loads the values, the properties edit that
''' copy, and commit writes all eight back.
''' </summary>
Public Class ConfigMaster
    Private Shared _myInstance As ConfigMaster
    Private _autoconnect As Integer = 0
    Private _comport As String = "Virtual"


    Private _vportPref As Integer = 21
    Private _protocol As String = "Caseview"
    Private _logsession As Integer = 4
    Private _license As String = ""
    Private _notifydcon As Integer = 0
    Private _notifytime As Integer = 5
    ''' <summary>
    ''' Key order matters, because the defaults array in the constructor is matched to these keys by
    ''' index.
    ''' </summary>
    Private Shared ReadOnly settingKeys As String() = {"autoconnect", "comport", "vportPref", "protocol", "logsession", "notifydcon", "notifytime", "license"}


    Public Property autoconnect As Integer
        Get
            Return _autoconnect
        End Get
        Set(value As Integer)
            _autoconnect = value
        End Set
    End Property
    Public Property comport As String
        Get
            Return _comport
        End Get
        Set(value As String)
            _comport = value
        End Set
    End Property
    Public Property vportPref As Integer
        Get
            Return _vportPref
        End Get
        Set(value As Integer)
            _vportPref = value
        End Set
    End Property
    Public Property protocol As String
        Get
            Return _protocol
        End Get
        Set(value As String)
            _protocol = value
        End Set
    End Property
    Public Property logsession As Integer
        Get
            Return _logsession
        End Get
        Set(value As Integer)
            _logsession = value
        End Set
    End Property
    Public Property license As String
        Get
            Return _license
        End Get
        Set(value As String)
            _license = value
        End Set
    End Property
    Public Property notifydcon As Integer
        Get
            Return _notifydcon
        End Get
        Set(value As Integer)
            _notifydcon = value
        End Set
    End Property
    Public Property notifytime As Integer
        Get
            Return _notifytime
        End Get
        Set(value As Integer)
            _notifytime = value
        End Set
    End Property

    ''' <summary>
    ''' Protected, so outside code gets the shared instance through GetConfig; every field
    ''' initializer above is overwritten here.
    ''' </summary>
    Protected Sub New()
        ' Indexed like settingKeys, so index 4 pairs "logsession" with "0" and index 5 pairs
        ' "notifydcon" with "1" when those keys are absent.
        Dim defaults As String() = {"0", "Virtual", "21", "Caseview", "0", "1", "5", ""}

        For ctr As Integer = 0 To settingKeys.Length - 1
            ' Only absent keys get a default; a key that is present with an empty value is left as
            ' it is.
            If ConfigurationManager.AppSettings(settingKeys(ctr)) Is Nothing Then
                addSetting(settingKeys(ctr), defaults(ctr))
            End If
        Next

        ' Values are read from a freshly opened configuration, so any defaults just saved by
        ' addSetting are included.
        Dim settings As KeyValueConfigurationCollection = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings

        ' A missing key yields Nothing, which Convert.ToInt32 turns into 0; a non-numeric value
        ' throws a FormatException out of the constructor and so out of GetConfig.
        _autoconnect = Convert.ToInt32(settings.Item("autoconnect")?.Value)
        _comport = settings.Item("comport")?.Value
        _vportPref = Convert.ToInt32(settings.Item("vportPref")?.Value)
        _protocol = settings.Item("protocol")?.Value
        _logsession = Convert.ToInt32(settings.Item("logsession")?.Value)
        _notifydcon = Convert.ToInt32(settings.Item("notifydcon")?.Value)
        _notifytime = Convert.ToInt32(settings.Item("notifytime")?.Value)
        _license = settings.Item("license")?.Value
    End Sub

    ''' <summary>
    ''' Creates the instance on the first call and reads the config file only then; later calls
    ''' return the same object, so unsaved edits are shared by all callers.
    ''' </summary>
    Public Shared Function GetConfig() As ConfigMaster
        If _myInstance Is Nothing Then _myInstance = New ConfigMaster

        Return _myInstance
    End Function

    ''' <summary>
    ''' Writes all eight fields, changed or not, and saves the file; values edited in the file after
    ''' construction are overwritten.
    ''' </summary>
    Public Sub commit()
        Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Dim settings As KeyValueConfigurationCollection = config.AppSettings.Settings

        'A key that could not be added when the config was loaded is added now.
        For Each k As String In settingKeys
            If settings.Item(k) Is Nothing Then settings.Add(k, "")
        Next

        ' Integers are stored as their decimal text, which the constructor parses back with
        ' Convert.ToInt32.
        settings.Item("autoconnect").Value = _autoconnect.ToString
        settings.Item("comport").Value = _comport

        settings.Item("vportPref").Value = _vportPref.ToString
        settings.Item("protocol").Value = _protocol
        settings.Item("logsession").Value = _logsession.ToString
        settings.Item("notifydcon").Value = _notifydcon.ToString
        settings.Item("notifytime").Value = _notifytime.ToString
        settings.Item("license").Value = _license

        config.Save()
    End Sub

    ''' <summary>
    ''' Adds one key with its value and saves, then refreshes appSettings so that the AppSettings
    ''' lookup in the constructor sees the new entry.
    ''' </summary>
    Private Sub addSetting(k As String, v As String)
        ' Any exception in this block is swallowed, so the key stays absent and reads as Nothing
        ' when the constructor loads values.
        Try
            Dim config As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            Dim settings As KeyValueConfigurationCollection = config.AppSettings.Settings

            settings.Add(k, v)
            config.Save(ConfigurationSaveMode.Modified)
            ConfigurationManager.RefreshSection(config.AppSettings.SectionInformation.Name)
        Catch caught As Exception

        End Try
    End Sub

End Class
