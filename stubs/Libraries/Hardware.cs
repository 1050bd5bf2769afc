// Replacement of the device's Hardware library: KeyPress presses a key, down then up, through the
// device's keybd_event (whose stand-in is stubs/coredll.c).
using System.Runtime.InteropServices;

namespace System {

public class Hardware {
	private const int KEYEVENTF_KEYUP = 2;

	[DllImport("coredll.dll")]
	private static extern void keybd_event(byte key, byte scan, int flags, int extraInfo);

	public void KeyPress(int key) {
		keybd_event((byte)key, 0, 0, 0);
		keybd_event((byte)key, 0, KEYEVENTF_KEYUP, 0);
	}
}
}
