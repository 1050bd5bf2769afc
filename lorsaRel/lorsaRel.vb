''' <summary>
''' Wraps Windows CE coredll calls for a device: a soft reset through KernelIoControl, AC-line and
''' battery readings from one power-status structure, a message beep, the tick count, and the
''' on-screen input panel's enabled state. The input panel is created with each instance and
''' released in Dispose, so the InputPanel property should not be used after disposal. Each power
''' reader refreshes the status with fUpdate set to True and then reads one field. The power
''' readers, the beep wrapper and the tick-count wrapper all return 0 when the call throws.
''' </summary>
Public Class lorsaRel
	Implements System.IDisposable
	Private mInputPanel As Microsoft.WindowsCE.Forms.InputPanel = New Microsoft.WindowsCE.Forms.InputPanel()
	Private mSipDefined As Boolean
	Public Property InputPanel() As Boolean
		Get
			Return Me.mInputPanel.Enabled
		End Get
		Set(ByVal Value As Boolean)
			Me.mInputPanel.Enabled = Value
			mSipDefined = True
		End Set
	End Property

	' //
	' // Define control codes instead of using CTL_CODE macro (not available in dotnet)
	' //
	Const FILE_DEVICE_HAL As Integer = &H101

	Const METHOD_BUFFERED As Integer = &H0
	Const FILE_ANY_ACCESS As Integer = &H0

	Private Function CTL_CODE(ByVal DeviceType As Integer, ByVal Func As Integer, ByVal Method As Integer, ByVal Access As Integer) As Integer
		' Packs the fields into one control code: device type in the high word, access at bit 14,
		' function at bit 2 and method in the low bits; for example, &H101 with function 15 gives
		' &H1010000 Or &H3C = &H101003C.
		CTL_CODE = ((DeviceType << 16) Or (Access << 14) Or (Func << 2) Or Method)
	End Function

	'       //
	'       // HAL code definitions
	'       //
	'	#define IOCTL_HAL_REBOOT CTL_CODE(FILE_DEVICE_HAL,  15, METHOD_BUFFERED, FILE_ANY_ACCESS)
	<System.Runtime.InteropServices.DllImport("Coredll.dll", EntryPoint:="KernelIoControl")> _
	Private Shared Function KernelIoControl(ByVal dwIoControlCode As Integer, ByVal lpInBuf As IntPtr, ByVal nInBufSize As Integer, ByVal lpOutBuf As IntPtr, ByVal nOutBufSize As Integer, ByRef lpBytesReturned As Integer) As Integer
	End Function


	Public Function SoftReset() As Integer
		Dim r As Integer = 0
		Dim nInBufSize As Integer = 0
		Dim nOutBufSize As Integer = 0

		Dim lpBytesReturned As Integer
		Dim dwIoControlCode As Integer

		dwIoControlCode = CTL_CODE(FILE_DEVICE_HAL, 15, METHOD_BUFFERED, FILE_ANY_ACCESS)

		' No input or output buffer is passed, so both pointers are IntPtr.Zero with sizes 0; the
		' bytes-returned count is discarded and the raw result is returned as is.
		r = KernelIoControl(dwIoControlCode, IntPtr.Zero, nInBufSize, IntPtr.Zero, nOutBufSize, lpBytesReturned)

		Return r
	End Function

	''' <summary>
	''' The device's power status, all 24 bytes, which it fills in full: keep field order and sizes
	''' as they are.
	''' </summary>
	Protected Friend Structure SYSTEM_POWER_STATUS_EX
		Public ACLineStatus As Byte
		Public BatteryFlag As Byte
		Public BatteryLifePercent As Byte
		Public Reserved1 As Byte
		Public BatteryLifeTime As Integer
		Public BatteryFullLifeTime As Integer
		Public Reserved2 As Byte
		Public BackupBatteryFlag As Byte
		Public BackupBatteryLifePercent As Byte
		Public Reserved3 As Byte
		Public BackupBatteryLifeTime As Integer
		Public BackupBatteryFullLifeTime As Integer
	End Structure


	Private Declare Function dzMessageBeep Lib "Coredll.dll" Alias "MessageBeep" (ByVal wType As Integer) As Integer
	Private Declare Function dzGetTickCount Lib "Coredll.dll" Alias "GetTickCount" () As Integer

	Const MB_ICONASTERISK As Integer = &H40
	Const MB_ICONEXCLAMATION As Integer = &H30
	Const MB_ICONHAND As Integer = &H10
	Const MB_ICONQUESTION As Integer = &H20
	Const MB_OK As Integer = &H0

	Private Declare Function GetSystemPowerStatusEx Lib "coredll.dll" (ByRef ps As SYSTEM_POWER_STATUS_EX, ByVal fUpdate As Boolean) As Boolean

	Public Function GetACLineStatus() As Integer
		Dim ps As SYSTEM_POWER_STATUS_EX
		Dim lStatus As Integer
		Try
			' The Boolean result is ignored; if the call fails without throwing, ps keeps its
			' zeroed default and 0 is returned, the same as a failure.
			GetSystemPowerStatusEx(ps, True)
			lStatus = ps.ACLineStatus
		Catch ex As Exception
			lStatus = 0
		End Try
		Return lStatus


	End Function
#Region "Power and Services"
	Public Function GetBatteryLifePercent() As Integer
		Dim ps As SYSTEM_POWER_STATUS_EX
		Dim lStatus As Integer
		Try
			GetSystemPowerStatusEx(ps, True)
			lStatus = ps.BatteryLifePercent
		Catch ex As Exception
			lStatus = 0
		End Try
		Return lStatus

	End Function
#End Region




	Public Function MessageBeep(ByVal wType As Integer) As Integer
		Try
			MessageBeep = dzMessageBeep(wType)
		Catch ex As Exception
			MessageBeep = 0
		End Try
	End Function

	'Return (The Tick Count)
	Public Function GetTickCount() As Integer

		Try
			' If the call throws, the function's return variable is never assigned, so it returns
			' 0.
			GetTickCount = dzGetTickCount()
		Catch ex As Exception
		End Try
	End Function

	Public Sub Dispose() Implements System.IDisposable.Dispose
		mInputPanel.Dispose()
	End Sub

End Class
