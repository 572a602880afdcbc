Imports System.Configuration

''' <summary>Settings, licence dialog, network selector, tracker.</summary>
Public Class JalvaRenTests
	<Fact>
	Public Sub ConfigMasterAddsMissingKeysWithDefaultsAndCommitSaves()
		Dim config As ConfigMaster = ConfigMaster.GetConfig()
		Dim saved As Func(Of String, String) = Function(key) ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings(key).Value
		Assert.Equal("Caseview", saved("protocol"))
		Assert.Equal("21", saved("vportPref"))
		Assert.Equal("Caseview", config.protocol)
		Assert.Equal(21, config.vportPref)
		Assert.Same(config, ConfigMaster.GetConfig())
		config.protocol = "Eclipse"
		config.vportPref = 7
		config.notifytime = 9
		config.commit()
		Assert.Equal("Eclipse", saved("protocol"))
		Assert.Equal("7", saved("vportPref"))
		Assert.Equal("9", saved("notifytime"))
		Assert.Equal("1", saved("notifydcon"))
	End Sub

	''' <summary>Shows the dialog as a caller does; gives the dialog, and later its licence.</summary>
	Private Function ShowLicense(result As List(Of String), Optional currentLc As String = "") As LicenseInput
		Later(Sub() result.Add(New LicenseInput("REQ-42", currentLc).getLicense()))
		Return DirectCast(WaitForm(Function(f) TypeOf f Is LicenseInput), LicenseInput)
	End Function

	<Fact>
	Public Sub LicenseDialogTakesDigitsAndThreeRefusalsCloseIt()
		Dim result As New List(Of String)
		Dim dialog As LicenseInput = ShowLicense(result)
		Dim letter As New KeyPressEventArgs("a"c)
		Dim digit As New KeyPressEventArgs("5"c)
		dialog.enforceNumKeyPress(Nothing, letter)
		dialog.enforceNumKeyPress(Nothing, digit)
		Assert.True(letter.Handled)
		Assert.False(digit.Handled)

		Answer(dialog, Nothing, "textBox1", "1234", "textBox2", "5678", "textBox3", "9012", "textBox4", "345")
		Assert.False(OnUi(Function() Find(Of Button)(dialog, "btn_Register").Enabled))
		Answer(dialog, "btn_Register", "textBox4", "3456")
		Assert.StartsWith("JalvaRen: Key 1234-5678-9012-3456 refused", TakeMessage())
		Answer(dialog, "btn_Register")
		Assert.NotNull(TakeMessage())
		Answer(dialog, "btn_Register")
		Assert.True(WaitFor(Function() result.Count = 1))
		Assert.Null(TakeMessage(500))
	End Sub

	<Fact>
	Public Sub LicenseDialogCancelGivesNothingAndValidateChecksIn()
		Dim result As New List(Of String)
		Answer(ShowLicense(result), "button2")
		Assert.True(WaitFor(Function() result.Count = 1))
		Assert.Equal("", result(0))
		Dim dialog As LicenseInput = ShowLicense(result, "1111-2222-3333-4444")
		Assert.Equal("1111-2222-3333-4444", TextOf(dialog, "lbl_myLicense"))
		Answer(dialog, "btn_manual")
		Assert.True(WaitFor(Function() result.Count = 2))
		Assert.Equal("check-in", result(1))
	End Sub

	<Fact>
	Public Sub NetSelectorPrefersWirelessAndRestoresTheDefaults()
		Dim metrics As New MMInetInteropDll.MMInetInternet()
		Dim ethernet, wireless As Integer
		metrics.GetDefaultMetricValue(ethernet, wireless)
		Dim selector As New NetSelector()
		Assert.True(selector.canManage)
		Assert.True(selector.selectWirelessNet(True))
		Dim nowEthernet, nowWireless As Integer
		metrics.GetDefaultMetricValue(nowEthernet, nowWireless)
		Assert.True(nowWireless < nowEthernet)
		selector.backToNormal()
		metrics.GetDefaultMetricValue(nowEthernet, nowWireless)
		Assert.Equal({ethernet, wireless}, {nowEthernet, nowWireless})
	End Sub

	<Fact>
	Public Sub TrackerPassesTheNamesInOrder()
		Dim tracker As New Tracker()
		Dim names As String() = Nothing
		AddHandler tracker.addedUsers, Sub(users) names = users
		tracker.addUserList(New List(Of Tracker.UserListItem) From {
			New Tracker.UserListItem With {.label = "Ann", .host = True},
			New Tracker.UserListItem With {.label = "Bob"}})
		Assert.Equal({"Ann", "Bob"}, names)
	End Sub
End Class
