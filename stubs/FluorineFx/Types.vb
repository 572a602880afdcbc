' Stand-in for the FluorineFx library (not served by any registry): only the types that the
' project's files name. NetConnection.vb holds the connection that does the work.

Namespace FluorineFx
	''' <summary>An ActionScript object: named values.</summary>
	Public Class ASObject
		Inherits Dictionary(Of String, Object)
	End Class

	Public Enum ObjectEncoding
		AMF0 = 0
		AMF3 = 3
	End Enum
End Namespace

Namespace FluorineFx.Net
	''' <summary>The error that a server call ended with.</summary>
	Public Class Fault
		Public Property FaultString As String
	End Class

	Friend Interface IAnswer
		Sub Answer(value As Object, isFault As Boolean)
	End Interface

	''' <summary>Hands the result of a server call to one handler, an error to the other.</summary>
	Public Class Responder(Of T)
		Implements IAnswer
		Private ReadOnly onResult As Action(Of T)
		Private ReadOnly onFault As Action(Of Fault)

		Public Sub New(result As Action(Of T), fault As Action(Of Fault))
			onResult = result
			onFault = fault
		End Sub

		Friend Sub Answer(value As Object, isFault As Boolean) Implements IAnswer.Answer
			If isFault Then
				onFault(New Fault With {.FaultString = Convert.ToString(value)})
			Else
				onResult(CType(NetConnection.Fit(value, GetType(T)), T))
			End If
		End Sub
	End Class

	Public Class NetStatusEventArgs
		Inherits EventArgs
		Public Sub New(info As ASObject)
			Me.Info = info
		End Sub
		Public ReadOnly Property Info As ASObject
	End Class

	Public Delegate Sub NetStatusHandler(sender As Object, e As NetStatusEventArgs)
End Namespace

Namespace FluorineFx.Messaging.Api.Service
	Public Interface IPendingServiceCall
		ReadOnly Property Result As Object
	End Interface

	Public Interface IPendingServiceCallback
		Sub ResultReceived(svcall As IPendingServiceCall)
	End Interface
End Namespace
