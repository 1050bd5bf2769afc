' lorsaRel on the stand-in of the device's kernel library (stubs/coredll.c).
Public Class LorsaRelTests
	''' <summary>
	''' xUnit creates a new test-class instance for each Fact, so every test gets its own device
	''' object.
	''' </summary>
	Private ReadOnly device As New Global.lorsaRel.lorsaRel()

	<Fact>
	Public Sub SoftResetAsksTheKernelToReboot()
		Assert.Equal(1, device.SoftReset())
	End Sub

	<Fact>
	Public Sub PowerStatusReadsMainsAndBatteryPercent()
		Environment.SetEnvironmentVariable("COREDLL_ACLINE", "0")
		Environment.SetEnvironmentVariable("COREDLL_BATTERY", "42")
		Try
			Assert.Equal(0, device.GetACLineStatus())
			Assert.Equal(42, device.GetBatteryLifePercent())
		Finally
			' Clearing both variables in Finally keeps these values from reaching later tests in
			' the same process, even when an assertion fails.
			Environment.SetEnvironmentVariable("COREDLL_ACLINE", Nothing)
			Environment.SetEnvironmentVariable("COREDLL_BATTERY", Nothing)
		End Try
	End Sub

	<Fact>
	Public Sub MessageBeepGivesTheDevicesAnswer()
		Assert.Equal(1, device.MessageBeep(&H30))
		Assert.Equal(0, device.MessageBeep(&H7))
	End Sub

	<Fact>
	Public Sub TickCountAdvances()
		Dim first As Integer = device.GetTickCount()
		Threading.Thread.Sleep(20)
		' The difference must be at least the 20 ms slept and at most ten seconds, which leaves
		' room for a slow scheduler.
		Assert.InRange(device.GetTickCount() - first, 20, 10000)
	End Sub

	<Fact>
	Public Sub InputPanelSwitchesAndDisposeReleasesIt()
		device.InputPanel = True
		Assert.True(device.InputPanel)
		device.InputPanel = False
		Assert.False(device.InputPanel)
		Dim released As Boolean
		' The private mInputPanel field is read by reflection, and its Disposed event then shows
		' that the device's Dispose passes on to the panel.
		Dim panel As ComponentModel.Component = GetType(Global.lorsaRel.lorsaRel).GetField("mInputPanel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(device)
		AddHandler panel.Disposed, Sub() released = True
		device.Dispose()
		Assert.True(released)
	End Sub
End Class
