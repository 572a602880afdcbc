''' <summary>
''' Stand-in for the licence service that LicenseInput asks. It always refuses: no key passes,
''' and status says why.
''' </summary>
Public Class licensingHelper
	Private lastStatus As String = ""

	Public Sub New(mode As Integer)
	End Sub

	''' <summary>Gives 0: the key is refused.</summary>
	Public Function verifyKey(key As String) As Integer
		lastStatus = "Key " & key & " refused: the licence service is not available."
		Return 0
	End Function

	Public ReadOnly Property status As String
		Get
			Return lastStatus
		End Get
	End Property
End Class
