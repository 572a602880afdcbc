Imports System.Collections.Generic
Imports System.Linq
Imports FluorineFx

''' <summary>
''' Callback handler for a realtime session. Raises events carrying
''' info messages, the list of connected users and steno data.
''' </summary>
Public Class NorvoNorClient
	Public Structure DepoUser
		Dim cid, name as String
	End Structure
	Public Structure UserListEntry
		Dim chatGroupID as Integer
		Dim label, data as String
		Dim host as Boolean
	End Structure
	Dim myClientID as String
	Public Event LDCInfo(Byval message as String)
	Public Event addedUsers(ByVal names() as String)
	Public Event stenoData(ByVal data as String)
	Public Event b64Data(ByVal data as String)
	Public Sub New()
	End Sub

	Public Sub onBWDone(params as Object())
		RaiseEvent LDCInfo("-onBWDone-")
	End Sub

	Public Sub onFault(fault as Object)
	End Sub

	Public Sub onMetaData(meta as Object)
	End Sub

	Public Sub acceptUser(name as String)
		RaiseEvent LDCInfo("acceptUser("+name+")")
	End Sub

	Public Sub bulkSingleUpdate(updates as Object())
		Dim temp As String="bulkSingleUpdates -> " + CStr(updates.Length)
		RaiseEvent LDCInfo(temp)
	End Sub

	Public Sub bulkReplace(btime as Integer, etime as Integer, data as String)
	End Sub

	Public Sub globReplace(orig as String, repl as String)
	End Sub

	Public Sub changeDuplicateUserName(modname as String)
		Dim message as String="changeDuplicateUserName -> " + modname
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub clearAlertHistory()
	End Sub

	Public Sub clearChatHistory()
	End Sub

	Public Sub close()
	End Sub

	Public Sub deleteUser(client as String)
		RaiseEvent LDCInfo("deleteUser( " + client + ")")
	End Sub

	Public Sub enterMeetingPassword()
	End Sub

	Public Sub forceSMDPause(thing as Object)
	End Sub

	Public Sub forceSMDStop(thing as Object)
	End Sub

	Public Sub hostApproval(status as Boolean, message as String)
	End Sub

	Public Sub onFCPublish(status as Object)
	End Sub

	Public Sub onFCUnpublish(status as Object)
	End Sub

	Public Sub receiveCompShare(cid as String, cskey as String)
	End Sub

	Public Sub receiveInitMeetVars(ulist as ASObject(), allUsers as Object, meeting as Object, mtgState as Object, mycid as String, tmpHist as String(), okVid as Boolean, okMic as Boolean, isRec as Boolean, Optional fmgStream as String="no_fmg")
		Dim message as String="receiveInitMeetVars() - " + mycid
		myClientID=mycid
		RaiseEvent LDCInfo(message)
		procUsers(ulist)
	End Sub

	Public Sub receiveMeetingInfo(meeting as Object)
		Dim message as String="receiveMeetingInfo()"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub receiveRawSteno(data as String)
		RaiseEvent stenoData(data)
	End Sub

	Public Sub sendAudioVolume(params as Object())
	End Sub

	Public Sub receiveAudioVolume(params as Object())
	End Sub

	Public Sub receiveB64Steno(data as String)
		RaiseEvent b64Data(data)
	End Sub

	Public Sub receiveRecordingStatus(yn as Boolean)
	End Sub

	Public Sub receiveRecordingDelay(delay as Integer)
	End Sub

	Public Sub receiveServerMessage(msg as String, priority as Integer)
		Dim message as String="receiveServerMessage: " + msg
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub receiveUpdateMeetingState(mtgState as Object)
		Dim message as String="receiveUpdateMeetingState"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub receiveUpdateUser(ByRef props as Object)
		Dim message as String="receiveUpdateUser"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub receiveUserList(ulist as ASObject())
		Dim message as String="receiveUserList"
		RaiseEvent LDCInfo(message)
		procUsers(ulist)
	End Sub

	Public Sub setKickBool(Optional message as String="")
		Dim kickstr as String = "setKickBool. " + message
		RaiseEvent LDCInfo(kickstr)
	End Sub

	Public Sub updateSteno(line as String)
		Dim message as String="updateSteno"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub updateStenoChar(data as String)
		Dim message as String="updateStenoChar"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub clearAllSteno()
		Dim message as String="clearAllSteno"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub singleUpdate(update as Object)
		Dim message as String="singleUpdate"
		RaiseEvent LDCInfo(message)
	End Sub

	Public Sub updateMessages(message as String, recipients as String())
		Dim msgstr as String = "-updateMessages- " + message
		RaiseEvent LDCInfo(msgstr)
	End Sub

	Public Sub addLine(data as Object)
	End Sub

	Public Sub rmvLine(data as Object)
	End Sub

	Public Sub waitForHost()
		Dim message as String = "waitforhost"
		RaiseEvent LDCInfo(message)
	End Sub

	Private Sub procUsers(ByVal userObj As ASObject())
		Dim x As Integer = 0
		Dim al As new List(Of String)
		Dim name() as String
		While x < userObj.Length
			Dim cgid As String = userObj(x)("chatGroupID").ToString
			Dim i As Integer = Convert.ToInt32(cgid)
			Dim cname As String = userObj(x)("label").ToString
			If (i>0) Then
				al.Add(cname)
			End If
			x=x+1
		End While
		name=al.ToArray()
		RaiseEvent addedUsers(name)
	End Sub

	Public Sub playFMGStream(Optional stream as String="noFMG")
	End Sub
End Class
