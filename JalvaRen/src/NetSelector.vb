' Detects whether the machine has both an active wireless and an active Ethernet interface, and if
' so lets callers favor one of them for internet traffic through the MMInetInternet interop
' object. The constructor runs the scan once, and reCheck repeats it only while the selector is
' still unusable. When both kinds are up, the default metrics are saved so that backToNormal can
' restore them after selectWirelessNet has changed them.
Imports System.Net.NetworkInformation

Public Class NetSelector

    Private metricWls As Integer
    Private metricEth As Integer
    Private inetMetrics As New MMInetInteropDll.MMInetInternet

    Private b_HasChange As Boolean
    Private b_Usable As Boolean

    Private defMetricWls As Integer
    Private defMetricEth As Integer


    Public ReadOnly Property canManage() As Boolean
        Get
            Return b_Usable
        End Get
    End Property

    Public Sub New()
        b_Usable = False
        b_HasChange = False
        checkInterfaces()
    End Sub

    ''' <summary>
    ''' Once b_Usable is true it stays true: no further scan is run and nothing clears it.
    ''' </summary>
    Public Function reCheck() As Boolean
        If b_Usable Then
            Return True
        End If
        checkInterfaces()
        Return b_Usable
    End Function

    Private Sub checkInterfaces()
        Dim nics As NetworkInterface() = NetworkInterface.GetAllNetworkInterfaces()

        Dim hasWIFI As Boolean = False
        Dim hasETH As Boolean = False

        For Each nic As NetworkInterface In nics
            Dim nicT As NetworkInterfaceType = nic.NetworkInterfaceType
            If nicT.Equals(NetworkInterfaceType.Loopback) Then
                Continue For
            End If

            Dim properties As IPInterfaceProperties = Nothing
            Dim ipv4 As IPv4InterfaceProperties = Nothing

            If nic.Supports(NetworkInterfaceComponent.IPv4) Then
                properties = nic.GetIPProperties()
                ipv4 = properties.GetIPv4Properties()
            End If

            If nic.OperationalStatus.Equals(OperationalStatus.Up) Then
                If nicT.Equals(NetworkInterfaceType.Wireless80211) Then
                    hasWIFI = True
                End If
                ' Because of the ElseIf, an interface whose name contains this text is never
                ' counted as Ethernet, even if its type is Ethernet.
                If nic.Name.IndexOf("ireless") > -1 Then
                    hasWIFI = True
                ElseIf nicT.Equals(NetworkInterfaceType.Ethernet) Then
                    hasETH = True
                End If
            End If
        Next

        ' Both kinds must be up; with only one, b_Usable stays false and no default metrics are
        ' read.
        If hasWIFI And hasETH Then
            b_Usable = True
            ' The values held in metricEth and metricWls after this call are kept as the defaults
            ' that backToNormal restores.
            inetMetrics.GetDefaultMetricValue(metricEth, metricWls)
            defMetricEth = metricEth
            defMetricWls = metricWls
        End If
    End Sub

    Function selectWirelessNet(ByVal useWireless As Boolean) As Boolean
        Dim resAdd As Integer
        Dim bRes As Boolean = False
        If useWireless Then
            resAdd = inetMetrics.SetWireLessInternet()
        Else
            resAdd = inetMetrics.SetEthernetInternet()
        End If

        ' Any result of zero or below counts as success, for example 0 gives true and 1 gives
        ' false.
        If resAdd < 1 Then
            bRes = True
            b_HasChange = True
        End If

        Return bRes
    End Function

    Sub backToNormal()
        ' Metrics are restored only after at least one successful selection. b_HasChange is never
        ' reset, so later calls restore the defaults again.
        If Not b_HasChange Then
            Return
        End If

        inetMetrics.SetDefaultMetricValue(defMetricEth, defMetricWls)
    End Sub

End Class
