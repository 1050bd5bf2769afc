' Stand-in for the device's Microsoft.WindowsCE.Forms library: the soft input panel as a plain
' switch, with no panel to show. Dispose is Component's.
Public Class InputPanel
	Inherits System.ComponentModel.Component

	Public Property Enabled As Boolean
End Class
