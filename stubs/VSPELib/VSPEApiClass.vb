''' <summary>
''' Stand-in for the virtual serial port driver's API (VSPELib). The driver can't be had here:
''' vspe_activate is its licence check and always refuses (returns 0). The other members keep a
''' plain in-memory table of devices.
''' </summary>
Public Class VSPEApiClass
	Private Class Device
		Public Name As String
		Public Info As String
	End Class

	Private devices As New List(Of Device)

	Public Function vspe_activate(key As String) As Integer
		Return 0
	End Function

	Public Sub vspe_initialize()
	End Sub

	Public Function vspe_createDevice(name As String, info As String) As Integer
		devices.Add(New Device With {.Name = name, .Info = info})
		Return devices.Count - 1
	End Function

	Public Sub vspe_destroyAllDevices()
		devices.Clear()
	End Sub

	Public Function vspe_startEmulation() As Integer
		Return devices.Count
	End Function

	Public Sub vspe_stopEmulation()
	End Sub

	Public Function vspe_getDevicesCount() As Integer
		Return devices.Count
	End Function

	Public Function vspe_getDeviceIdByIdx(idx As Integer) As Integer
		Return idx
	End Function

	''' <summary>Gives the id of the Connector on COMn, or -1.</summary>
	Public Function vspe_getDeviceIdByComPortIndex(port As Integer) As Integer
		Return devices.FindIndex(Function(d) d.Info.StartsWith(port.ToString & ";"))
	End Function

	Public Sub vspe_getDeviceInfo(id As Integer, ByRef name As String, ByRef info As String, ByRef type As Integer, ByRef inst As Integer)
		name = devices(id).Name
		info = devices(id).Info
		type = 0
		inst = 0
	End Sub
End Class
