' Receives completion callbacks for pending FluorineFx service calls and reads the result only
' when one is present.
Imports FluorineFx.Messaging.Api.Service

Public Class MTResponder
    Implements IPendingServiceCallback

    Public Sub ResultReceived(svcall As IPendingServiceCall) Implements IPendingServiceCallback.ResultReceived

        If svcall.Result IsNot Nothing Then
            svcall.Result.ToString()
        End If


    End Sub

End Class
