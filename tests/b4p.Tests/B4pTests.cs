// The program started as Main starts it, on a display, and pressed through its controls' own
// events.
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;
using Dbasic;
using Dbasic.EnhancedControls;
using Xunit;

/// <summary>
/// Runs the program under xunit as Main would: Start builds a b4p, and an Application.Idle handler
/// waits for its first window, reads the window's private b4p field, runs the test's action on it
/// and then closes the window so construction can finish. Raise calls Control's protected
/// OnMouseDown, OnMouseUp or OnClick by reflection on a control read from the program's private
/// fields, so each test presses buttons through their own events. Any open form that is not a
/// CEnhancedForm is counted as an error dialog and answered No. An exception from the action is
/// captured and rethrown only after the message loop has ended.
/// </summary>
public class B4pTests {
	/// <summary>
	/// GetField returns null for an unknown name or a private field declared on a base type, and
	/// GetValue on null then throws NullReferenceException.
	/// </summary>
	static T Field<T>(object o, string name) {
		return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
	}

	// Raises a control's own event as a press does: "OnMouseDown", "OnMouseUp" or "OnClick".
	static void Raise(b4p program, string control, string onEvent) {
		// Click gets EventArgs.Empty; both mouse events get a single left-button press at (1,1).
		EventArgs e = onEvent == "OnClick" ? EventArgs.Empty : new MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0);
		typeof(Control).GetMethod(onEvent, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Field<Control>(program, control), new object[] { e });
	}

	// Error dialogs shown so far; each is answered No.
	static int dialogs;

	// Starts the program; once its window is up, runs act on it, then closes the window if act left
	// it open, which ends Application.Run and so the constructor.
	static b4p Start(Action<b4p> act) {
		b4p program = null;
		ExceptionDispatchInfo failure = null;
		EventHandler idle = delegate {
			foreach (Form form in Application.OpenForms)
				if (!(form is CEnhancedForm)) {
					// Setting DialogResult on a modal dialog ends it, and the return leaves the
					// rest of this idle pass undone.
					dialogs++;
					form.DialogResult = DialogResult.No;
					return;
				}
			// The action runs only once: after program is set, later idle passes only answer
			// dialogs.
			if (program != null || Application.OpenForms.Count == 0)
				return;
			Form window = Application.OpenForms[0];
			program = Field<b4p>(window, "b4p");
			try {
				act(program);
			}
			catch (Exception e) {
				// Captured instead of rethrown, so the exception does not escape through
				// Application.Run; Throw below keeps its original stack trace.
				failure = ExceptionDispatchInfo.Capture(e);
			}
			// The action may have closed the window itself, as the cancel test does.
			if (!window.IsDisposed)
				window.Close();
		};
		Application.Idle += idle;
		new b4p(new string[0]);
		// Removed so a later test's Start does not also fire this test's handler.
		Application.Idle -= idle;
		if (failure != null)
			failure.Throw();
		Assert.NotNull(program);
		return program;
	}

	[Fact]
	public void StartShowsTheFullScreenWindowAndItsButtons() {
		Start(program => {
			Assert.Equal(Screen.PrimaryScreen.Bounds, program.mainForm.Bounds);
			Assert.Equal(FormBorderStyle.None, program.mainForm.FormBorderStyle);
			// The argument -16777216 is 0xFF000000, opaque black.
			Assert.Equal(Color.FromArgb(-16777216), program.mainForm.BackColor);
			Assert.Equal(new Size(480, 800), Field<CEnhancedImage>(program, "__main_image1").MyBitmap.Size);
			Assert.Equal(new Rectangle(0, 0, 480, 35), Field<Control>(program, "__main_info").Bounds);
			Assert.Equal(new Rectangle(60, 320, 100, 100), Field<Control>(program, "__main_btnss").Bounds);
			Assert.Equal(new Rectangle(188, 320, 100, 100), Field<Control>(program, "__main_btnrestart").Bounds);
			Assert.Equal(new Rectangle(315, 320, 100, 100), Field<Control>(program, "__main_btncancel").Bounds);
			Assert.True(Field<Control>(program, "__main_btnss").Visible);
			foreach (string icon in new[] { "__main_cancelss", "__main_acceptss", "__main_cancelsoft", "__main_acceptsoft" })
				Assert.False(Field<Control>(program, icon).Visible);
			// Both text controls start empty.
			Assert.Equal("", Field<Control>(program, "__main_infolabel").Text);
			Assert.Equal("", Field<Control>(program, "__main_message").Text);
		});
	}

	[Fact]
	public void InfoStripShowsTheVersionWhilePressed() {
		Start(program => {
			// The strip holds a nonempty text only between the press and the release.
			Raise(program, "__main_info", "OnMouseDown");
			Assert.NotEqual("", Field<Control>(program, "__main_infolabel").Text);
			Raise(program, "__main_info", "OnMouseUp");
			Assert.Equal("", Field<Control>(program, "__main_infolabel").Text);
		});
	}

	[Theory]
	[InlineData("__main_btnss", "__main_btnrestart", "__main_cancelss", "__main_acceptss", "Shutdown device ?")]
	[InlineData("__main_btnrestart", "__main_btnss", "__main_cancelsoft", "__main_acceptsoft", "Restart device ?")]
	public void PromptAsksAndItsCancelBringsTheButtonsBack(string button, string other, string cancel, string accept, string question) {
		Start(program => {
			// Pressing one device button hides the other buttons and shows that prompt's own
			// cancel and accept icons.
			Raise(program, button, "OnMouseDown");
			Assert.Equal(question, Field<Control>(program, "__main_message").Text);
			Assert.True(Field<Control>(program, cancel).Visible && Field<Control>(program, accept).Visible);
			Assert.False(Field<Control>(program, other).Visible || Field<Control>(program, "__main_btncancel").Visible);
			Raise(program, cancel, "OnClick");
			Assert.Equal("", Field<Control>(program, "__main_message").Text);
			Assert.False(Field<Control>(program, cancel).Visible || Field<Control>(program, accept).Visible);
			Assert.True(Field<Control>(program, other).Visible && Field<Control>(program, "__main_btncancel").Visible);
		});
	}

	[Theory]
	[InlineData("__main_btnss", "__main_acceptss", "keybd_event 223 down\nkeybd_event 223 up\n")]
	[InlineData("__main_btnrestart", "__main_acceptsoft", "KernelIoControl reboot\n")]
	public void AcceptReachesTheDevice(string button, string accept, string records) {
		// The device calls are expected in the file named by COREDLL_LOG, one line each, compared
		// as a whole.
		string log = Path.GetTempFileName();
		Environment.SetEnvironmentVariable("COREDLL_LOG", log);
		try {
			Start(program => {
				Raise(program, button, "OnMouseDown");
				Raise(program, accept, "OnClick");
			});
			Assert.Equal(records, File.ReadAllText(log));
		}
		finally {
			// Cleared before the file is deleted so later tests do not keep writing to it.
			Environment.SetEnvironmentVariable("COREDLL_LOG", null);
			File.Delete(log);
		}
	}

	[Fact]
	public void CancelEndsTheProgramAndCloseProgramCleansUp() {
		bool released = false;
		b4p ended = Start(program => {
			// Hooked before the press, so released becomes true only if closing disposed the input
			// panel.
			Field<Component>(Field<object>(program, "__main_dz"), "mInputPanel").Disposed += delegate { released = true; };
			Raise(program, "__main_btncancel", "OnMouseDown");
			Assert.True(program.mainForm.IsDisposed);
		});
		Assert.True(released);
		// Read after Start returns, once CloseProgram has emptied the controls table and cleared
		// shownForm.
		Assert.Empty(ended.htControls);
		Assert.Null(ended.shownForm);
	}

	[Fact]
	public void ErrorsPassSilentlyOnceQuittingAndNoOnTheDialogEndsTheProgram() {
		Start(program => {
			int shown = dialogs;
			program.quitFlag = true;
			// With quitFlag set, ShowError returns true and shows no dialog.
			Assert.True(program.ShowError(new Exception("silent"), "__main_acceptsoft_click"));
			Assert.Equal(shown, dialogs);
			program.quitFlag = false;
			// The dialog is answered No by the idle handler, which is expected to set quitFlag and
			// close the main form.
			Assert.True(program.ShowError(new Exception("asked"), "__main_acceptsoft_click"));
			Assert.True(dialogs == shown + 1 && program.quitFlag && program.mainForm.IsDisposed);
		});
	}

	[Fact]
	public void ComparisonsMatchEmptyAndZeroOnTheirSides() {
		// An empty action closes the window at once; the comparisons below run after the message
		// loop has ended.
		b4p program = Start(started => { });
		// An empty string matches "0" on either side, but "00" matches neither "" nor "0".
		Assert.True(program.CompareEqual("", "0") && program.CompareEqual("0", "") && program.CompareEqual("a", "a"));
		Assert.False(program.CompareEqual("0", "a") || program.CompareEqual("", "00"));
		// LCompareEqual matches an empty left against "0", and RCompareEqual matches an empty
		// right; neither accepts the empty string on the other side.
		Assert.True(program.LCompareEqual("", "0") && program.LCompareEqual("a", "a"));
		Assert.False(program.LCompareEqual("0", ""));
		Assert.True(program.RCompareEqual("0", "") && program.RCompareEqual("a", "a"));
		Assert.False(program.RCompareEqual("", "0"));
	}
}
