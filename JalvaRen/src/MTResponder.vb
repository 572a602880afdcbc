Imports FluorineFx.Messaging.Api.Service

Public Class MTResponder
    Implements IPendingServiceCallback

    Public Sub ResultReceived(svcall As IPendingServiceCall) Implements IPendingServiceCallback.ResultReceived

        ' A null result is ignored, and a non-null one is only turned into text.
        If svcall.Result IsNot Nothing Then
            Dim test As Object = svcall.Result
            Dim riscov As String = test.ToString
        End If


    End Sub

End Class
