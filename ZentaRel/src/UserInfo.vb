''' <summary>
''' Describes one connected user, and the constructor stores only the name while IsHost defaults to
''' True. The OS, FPVersion, Browser and ClientType properties return fixed private strings that
''' nothing here changes. Meeting, chat, session, permission and connection fields are public and
''' left for callers to fill.
''' </summary>
Public Class UserInfo
	Public Sub New(ByVal name As String)
		Me.UserName = name
	End Sub
	
	Public UserName As String
	Public IsHost As Boolean = True
	Public MeetID As Integer
	
	Public ReadOnly Property OS As String
	Get
		Return osInfo
	End Get
	End Property
	Public ReadOnly Property FPVersion As String
	Get
		Return fpInfo
	End Get
	End Property
	Public ReadOnly Property Browser As String
	Get
		Return browserInfo
	End Get
	End Property
	Public ReadOnly Property ClientType As String
	Get
		Return clntype
	End Get
	End Property
	Private osInfo As String = "Windows"
	Private fpInfo As String = "10.3.181"
	Private browserInfo As String = "QuavaRio Relay"
	Private clntype As String = "APP"
	
	Public chatGroupID As Integer = 0
	Public chatGroupPass As String
	
	Public dsKey As String
	Public phpsession As String
	
	Public Permissions As PermissionsObj
	
	Public ConnType As String
	Public ConnPort As Integer
End Class
