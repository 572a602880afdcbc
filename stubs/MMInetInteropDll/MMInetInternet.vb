''' <summary>
''' Stand-in for the Windows library that sets the route metrics of the wired and wireless links.
''' It keeps a plain in-memory pair of metrics for the machine; the lower metric is the preferred
''' route. A result below 1 means success.
''' </summary>
Public Class MMInetInternet
	Private Shared ethernetMetric As Integer = 10
	Private Shared wirelessMetric As Integer = 20

	''' <summary>Gives the metrics in force now.</summary>
	Public Function GetDefaultMetricValue(ByRef ethernet As Integer, ByRef wireless As Integer) As Integer
		ethernet = ethernetMetric
		wireless = wirelessMetric
		Return 0
	End Function

	Public Function SetWireLessInternet() As Integer
		wirelessMetric = Math.Min(wirelessMetric, ethernetMetric) - 1
		Return If(wirelessMetric < 1, 1, 0)
	End Function

	Public Function SetEthernetInternet() As Integer
		ethernetMetric = Math.Min(wirelessMetric, ethernetMetric) - 1
		Return If(ethernetMetric < 1, 1, 0)
	End Function

	Public Function SetDefaultMetricValue(ethernet As Integer, wireless As Integer) As Integer
		ethernetMetric = ethernet
		wirelessMetric = wireless
		Return 0
	End Function
End Class
