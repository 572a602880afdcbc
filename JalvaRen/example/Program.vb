Imports JalvaRen

''' <summary>
''' A LAN realtime server on port 8181, ZentaRel's Local port. The password is the first argument.
''' Each line typed is sent to the clients; a line "/clear" starts a new session.
''' </summary>
Module Program
	Sub Main(args As String())
		Dim server As New LocalServer(8181)
		server.password = If(args.Length > 0, args(0), "")
		server.stenoProtocol = ConfigMaster.GetConfig().protocol
		AddHandler server.localServStatus, Sub(info) Console.WriteLine(info)
		AddHandler server.localServConnected, Sub(up) Console.WriteLine("Server running: " & up.ToString)
		server.servStart()
		If Not server.active Then Return
		Dim line As String = Console.ReadLine()
		While line IsNot Nothing
			If line = "/clear" Then
				server.clearText()
			Else
				server.distrib(Text.Encoding.GetEncoding(28591).GetBytes(line & vbCrLf))
			End If
			line = Console.ReadLine()
		End While
		server.servStop()
	End Sub
End Module
