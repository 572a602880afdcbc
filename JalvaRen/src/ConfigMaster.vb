Imports System.Configuration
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
    Private Shared ReadOnly setArray As String() = {"autoconnect", "comport", "vportPref", "protocol", "logsession", "notifydcon", "notifytime", "license"}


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

    Protected Sub New()
        Dim defaults As String() = {"0", "Virtual", "21", "Caseview", "0", "1", "5", ""}
        Dim chkLoad As Integer() = {1, 0, 1, 0, 1, 1, 1, 0}

        For ctr As Integer = 0 To setArray.Length - 1
            If ConfigurationManager.AppSettings(setArray(ctr)) Is Nothing Then
                addSetting(setArray(ctr), defaults(ctr))
            End If
        Next

        Dim cfgapp As KeyValueConfigurationCollection = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings

        _autoconnect = Convert.ToInt32(cfgapp.Item("autoconnect")?.Value)
        _comport = cfgapp.Item("comport")?.Value
        _vportPref = Convert.ToInt32(cfgapp.Item("vportPref")?.Value)
        _protocol = cfgapp.Item("protocol")?.Value
        _logsession = Convert.ToInt32(cfgapp.Item("logsession")?.Value)
        _notifydcon = Convert.ToInt32(cfgapp.Item("notifydcon")?.Value)
        _notifytime = Convert.ToInt32(cfgapp.Item("notifytime")?.Value)
        _license = cfgapp.Item("license")?.Value
    End Sub

    Public Shared Function GetConfig() As ConfigMaster
        If _myInstance Is Nothing Then _myInstance = New ConfigMaster

        Return _myInstance
    End Function

    Public Sub commit()
        Dim bstcfg As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Dim bstapp As KeyValueConfigurationCollection = bstcfg.AppSettings.Settings

        'A key that could not be added when the config was loaded is added now.
        For Each k As String In setArray
            If bstapp.Item(k) Is Nothing Then bstapp.Add(k, "")
        Next

        bstapp.Item("autoconnect").Value = _autoconnect.ToString
        bstapp.Item("comport").Value = _comport

        bstapp.Item("vportPref").Value = _vportPref.ToString
        bstapp.Item("protocol").Value = _protocol
        bstapp.Item("logsession").Value = _logsession.ToString
        bstapp.Item("notifydcon").Value = _notifydcon.ToString
        bstapp.Item("notifytime").Value = _notifytime.ToString
        bstapp.Item("license").Value = _license

        Try
            bstcfg.Save()
        Catch caught As Exception
            Throw
        End Try
    End Sub

    Private Sub addSetting(k As String, v As String)
        Try
            Dim bstcfg As Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            Dim bstapp As KeyValueConfigurationCollection = bstcfg.AppSettings.Settings

            bstapp.Add(k, v)
            bstcfg.Save(ConfigurationSaveMode.Modified)
            ConfigurationManager.RefreshSection(bstcfg.AppSettings.SectionInformation.Name)
        Catch caught As Exception

        End Try
    End Sub

End Class
