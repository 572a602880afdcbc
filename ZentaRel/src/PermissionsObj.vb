''' <summary>
''' Holds one participant's capability flags as public Boolean fields with fixed defaults, where
''' receiving audio, email invites, surveys and file transfer start enabled and every other flag
''' starts disabled.
''' </summary>
Public Class PermissionsObj
	Public Host As Boolean = False
	Public StreamMgr As Boolean = False
	
	Public hasVideo As Boolean = False
	Public hasMic As Boolean = False
	Public ReceiveAudio As Boolean = True
	Public ReceiveVideo As Boolean = False
	Public Chat As Boolean = False
	Public ReceiveSteno As Boolean = False
	Public ReceiveRaw As Boolean = False
	
	Public VidLayout As Boolean = False
	Public VidOptions As Boolean = False
	Public EmailInvite As Boolean = True
	Public Surveys As Boolean = True
	Public DownloadFile As Boolean = True
	Public UploadFile As Boolean = True
End Class
