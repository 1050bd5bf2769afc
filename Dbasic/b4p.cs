/*
 * Runs a small full-screen program that offers three large buttons to shut down the device,
 * restart it or close the window. The constructor finds the program directory, then `initialize`
 * registers every sub in `htSubs` and builds the form and its controls into `htControls`. After
 * that, `__main_app_start` creates the library objects, goes full screen and shows the form, and
 * the message loop runs only if `shownForm` is set by then. Pressing shutdown or restart reveals a
 * matching pair of confirm and cancel image buttons along with a prompt, and the cancel handlers
 * restore the first screen. Every handler catches its own exceptions and hands them to
 * `ShowError`, which pauses running timers while its dialog is open.
 */
using System;
using System.IO;
using System.Reflection;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Text;
using System.Threading;
using System.Globalization;
using Dbasic;
using Dbasic.EnhancedControls;

namespace Dbasic {



public class b4p {
	/// <summary>
	/// `ShowError` closes this form when the user declines to continue, and `CloseProgram` leaves
	/// it out of its closing pass.
	/// </summary>
	public CEnhancedForm mainForm = null;
	public CEnhancedObject CEnhancedObject;
	public Color transColor = Color.Violet;
	public SolidBrush foreBrush = new SolidBrush(Color.Violet);
	/// <summary>
	/// Maps sub names to `del0` delegates. `Hashtable.Add` throws on a duplicate key, so
	/// `initialize` can fill it only once per instance.
	/// </summary>
	public Hashtable htSubs = new Hashtable();
	/// <summary>
	/// Maps names to controls and library objects. `ShowError` scans it for timers, `CloseProgram`
	/// tears it down, and `AddRuntimeEvent` looks controls up in it.
	/// </summary>
	public Hashtable htControls = new Hashtable();
	public ASCIIEncoding ae = new ASCIIEncoding();
	public string sender = "";
	/// <summary>
	/// Each value is cast to `IStream` and closed in `CloseProgram`, so anything stored here must
	/// implement that interface.
	/// </summary>
	public Hashtable htStreams = new Hashtable();
	private Random rnd = new Random();
	public CEnhancedForm shownForm = null;
	public CaseInsensitiveComparer caseNotCompare;
	public Comparer caseCompare;
	public CCompareNumbers numbersCompare;
	/// <summary>
	/// Once this is set, `ShowError` returns true at once without a dialog, which keeps errors
	/// raised during shutdown from producing more prompts.
	/// </summary>
	public bool quitFlag = false;
	private Other Other;
	private string[] localVars;
	public string dateFormat = "MM/dd/yyyy";
	public string timeFormat = "HH:mm";
	/// <summary>
	/// Holds the assembly's directory with the `"file:\"` prefix stripped when that prefix is
	/// present.
	/// </summary>
	public string b4pdir;
	/// <summary>
	/// Stays `"true"` unless the code base carried the file prefix and the platform is not Windows
	/// CE, in which case it becomes `"false"`.
	/// </summary>
	private string cPPC;
	public Thread tdRunning;
	public Exception lastError;
	private string[] var__main_args;
	private CEnhancedForm __main_form1;
	private CEnhancedImageButton __main_info;
	private CEnhancedLabel __main_infolabel;
	private CEnhancedImageButton __main_cancelsoft;
	private CEnhancedImageButton __main_cancelss;
	private CEnhancedImageButton __main_acceptsoft;
	private CEnhancedImageButton __main_acceptss;
	private CEnhancedLabel __main_message;
	private CEnhancedImageButton __main_btncancel;
	private CEnhancedImageButton __main_btnrestart;
	private CEnhancedImageButton __main_btnss;
	private CEnhancedImage __main_image1;
	private System.Hardware __main_hw;
	private lorsaRel.lorsaRel __main_dz;
	private FormLib.FormLib __main_fmlib;
	/// <summary>
	/// Startup order matters: `initialize` must build `__main_form1` and the controls before
	/// `__main_app_start` looks up Form1 and shows it.
	/// </summary>
	public b4p(string[] args) {
		try {
			CEnhancedObject = new CEnhancedObject(this);
			Other = new Other(this);

			// Records the constructing thread, which is also the thread that later runs the
			// message loop.
			tdRunning = Thread.CurrentThread;
			b4pdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase);
			cPPC = "true";
			if (b4pdir.StartsWith("file:\\")) {
				// Removes the six characters of `"file:\"`, turning `"file:\C:\Apps"` into
				// `"C:\Apps"`.
				b4pdir = b4pdir.Remove(0, 6);
				if (Environment.OSVersion.Platform != PlatformID.WinCE)
					cPPC = "false";
			}
			
			var__main_args = args;
			initialize();

			_globals();
			__main_app_start();


			// `Application.Run` blocks until the form closes. When `shownForm` is still null, the
			// constructor simply returns and `Main` ends.
			if (shownForm != null)
				System.Windows.Forms.Application.Run(shownForm);
		}
		catch (Exception e) {
			// Any exception escaping setup, including one thrown by `initialize`, ends up here
			// instead of in `ShowError`, and the program then exits.
			MessageBox.Show("Error loading program.\n" + e.Message, "Basic4ppc", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
		}

	}
	/// <summary>
	/// Enhanced controls attach runtime events themselves, while any other object is handed to
	/// `CEnhancedObject` with its name. An unknown name looks up null, fails the `is` test and
	/// takes the else branch.
	/// </summary>
	private void AddRuntimeEvent(string name, string eventName, string subName) {
		if (htControls[name] is IEnhancedControl) {
			((IEnhancedControl)htControls[name]).AddRunTimeEvent(eventName, subName);
		} else {
			CEnhancedObject.AddRunTimeEvent(htControls[name], name, eventName, subName);
		}
	}
	/// <summary>
	/// No global variables are declared, so this returns an empty string.
	/// </summary>
	private string _globals() 
	{
		return "";
	}
	/// <summary>
	/// Windows Forms requires a single-threaded apartment on the UI thread.
	/// </summary>
	[STAThread()]
	static void Main(string[] args) {
		new b4p(args);
	}

	/// <summary>
	/// Treats an empty string and `"0"` as equal in either order, so an unset value compares equal
	/// to zero. Otherwise the comparison is exact and ordinal, so `("0", "0.0")` is false.
	/// </summary>
	public bool CompareEqual(string lSide, string rSide) {
		if ((lSide == "" && rSide == "0") || (lSide == "0" && rSide == "")) {
			return true;
		}

		return lSide == rSide;
	}
	/// <summary>
	/// One-sided form of `CompareEqual`: `("", "0")` is true but `("0", "")` falls through to plain
	/// equality and is false.
	/// </summary>
	public bool LCompareEqual(string lSide, string rSide) {
		if (lSide == "" && rSide == "0") {
			return true;
		}

		return lSide == rSide;
	}

	/// <summary>
	/// Mirror of `LCompareEqual`: `("0", "")` is true and `("", "0")` is false.
	/// </summary>
	public bool RCompareEqual(string lSide, string rSide) {
		if (lSide == "0" && rSide == "") {
			return true;
		}

		return lSide == rSide;
	}
	/// <summary>
	/// Returns true when the program is quitting, either already flagged or because the user
	/// answered No, and returns false to let execution continue. The handlers in this class ignore
	/// the return value.
	/// </summary>
	public bool ShowError(Exception ex, string subName) {
		// Resets the cursor so a wait cursor left by the failing sub does not stay on screen
		// during the dialog.
		Cursor.Current = Cursors.Default;
		if (quitFlag)
			return true;

		// Enabled timers are switched off while the modal box is up so their ticks cannot raise
		// further errors behind it. Only those switched off here are remembered.
		ArrayList disabledTimers = new ArrayList();

		foreach (DictionaryEntry deEntry in htControls) {
			object o = deEntry.Value;
			if (o is System.Windows.Forms.Timer && ((System.Windows.Forms.Timer)o).Enabled) {
				((System.Windows.Forms.Timer)o).Enabled = false;
				disabledTimers.Add(o);
			}
		}

		if (MessageBox.Show(String.Concat("An error occurred on sub ", subName, ".\r\n\r\n", ex.Message, "\r\nContinue?"),
			"Basic4ppc", MessageBoxButtons.YesNo, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1) == DialogResult.No) {
			// Setting the flag before closing makes any error raised during the close return early
			// rather than prompting again.
			quitFlag = true;
			if (mainForm != null) {
				mainForm.Close();
			}
			return true;
		}
		else {
			// Re-enables only the timers this call disabled, so timers that were already off stay
			// off.
			foreach (System.Windows.Forms.Timer tmr in disabledTimers) {
				tmr.Enabled = true;
			}
		}


		return false;
	}


	
	/// <summary>
	/// Sets `quitFlag` first so errors during teardown stay silent in `ShowError`. It then closes
	/// streams, closes forms, stops timers and disposes every `IDisposable` entry. Both tables are
	/// cleared only after their loops, because a `Hashtable` cannot be changed while it is being
	/// enumerated.
	/// </summary>
	public void CloseProgram() {
		quitFlag = true;
		shownForm = null;
		if (CEnhancedObject.htShemotAzamim != null)
			CEnhancedObject.htShemotAzamim.Clear();
		foreach (DictionaryEntry deEntry in htStreams) {
			((IStream)deEntry.Value).Close();
		}
		htStreams.Clear();
		foreach (DictionaryEntry deEntry in htControls) {
			object o = deEntry.Value;

			// `mainForm` is not closed here, but the try block below still disposes it like every
			// other `IDisposable` entry, including forms that were just closed.
			if (o is CEnhancedForm && o != mainForm)
				((CEnhancedForm)o).Close();

			else if (o is System.Windows.Forms.Timer)
				((System.Windows.Forms.Timer)o).Enabled = false;

			// Dispose exceptions are swallowed so one failing object does not stop the rest from
			// being released.
			try {
				if (o != null)
					if (o is IDisposable) {
						((IDisposable)o).Dispose();
					}
			}
			catch {
			}
		}
		htControls.Clear();
		GC.Collect();
		Cursor.Current = Cursors.Default;
	}

	/// <summary>
	/// Enters the restart confirmation state: shows the soft-reset pair, hides the shutdown and
	/// cancel buttons and leaves restart visible. Because shutdown is hidden, the user cannot open
	/// the other pair, which sits at the same coordinates.
	/// </summary>
	private string __main_btnrestart_buttondown() {
		try {
			__main_cancelsoft.Visible = true;
			__main_acceptsoft.Visible = true;
			__main_btnss.Visible = false;
			__main_btncancel.Visible = false;
			__main_message.Text = "Restart device ?";
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_btnrestart_buttondown");
			return "";
		}
	}

	/// <summary>
	/// Nothing on screen is reset after the call, so the confirm pair stays visible if the call
	/// returns.
	/// </summary>
	private string __main_acceptss_click() {
		try {
			__main_hw.KeyPress(223);
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_acceptss_click");
			return "";
		}
	}

	/// <summary>
	/// Enters the shutdown confirmation state. This mirrors the restart handler, except that
	/// `btnss` stays visible and `btnrestart` is hidden.
	/// </summary>
	private string __main_btnss_buttondown() {
		try {
			__main_cancelss.Visible = true;
			__main_acceptss.Visible = true;
			__main_btnrestart.Visible = false;
			__main_btncancel.Visible = false;
			__main_message.Text = "Shutdown device ?";
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_btnss_buttondown");
			return "";
		}
	}

	/// <summary>
	/// Returns to the first screen: the three large buttons reappear, the prompt is cleared and the
	/// shutdown pair is hidden.
	/// </summary>
	private string __main_cancelss_click() {
		try {
			__main_acceptss.Visible = false;
			__main_btnss.Visible = true;
			__main_btnrestart.Visible = true;
			__main_btncancel.Visible = true;
			__main_message.Text = "";
			__main_cancelss.Visible = false;
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_cancelss_click");
			return "";
		}
	}

	/// <summary>
	/// Paired with `__main_info_buttondown`. Releasing the top strip clears the bottom label, so
	/// the text shows only while it is held.
	/// </summary>
	private string __main_info_buttonup() {
		try {
			__main_info.BackColor = Color.FromArgb(0, 0, 0);
			__main_infolabel.Text = "";
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_info_buttonup");
			return "";
		}
	}

	/// <summary>
	/// Closes the main form, which ends `Application.Run` when that form is the one the loop is
	/// running.
	/// </summary>
	private string __main_btncancel_buttondown() {
		try {
			__main_form1.close();
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_btncancel_buttondown");
			return "";
		}
	}

	/// <summary>
	/// Restart-side counterpart of `__main_cancelss_click`. It restores the same three buttons and
	/// hides the soft-reset pair.
	/// </summary>
	private string __main_cancelsoft_click() {
		try {
			__main_acceptsoft.Visible = false;
			__main_btnss.Visible = true;
			__main_btnrestart.Visible = true;
			__main_btncancel.Visible = true;
			__main_message.Text = "";
			__main_cancelsoft.Visible = false;
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_cancelsoft_click");
			return "";
		}
	}

	/// <summary>
	/// Both press and release set the same back colour, so the strip looks unchanged while the
	/// label text comes and goes.
	/// </summary>
	private string __main_info_buttondown() {
		try {
			__main_info.BackColor = Color.FromArgb(0, 0, 0);
			__main_infolabel.Text = "Sample Studio: Touch HD PowerOFF v0.2";
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_info_buttondown");
			return "";
		}
	}

	/// <summary>
	/// Confirms restart through lorsaRel's soft reset.
	/// </summary>
	private string __main_acceptsoft_click() {
		// Like the other handlers, a failure goes to `ShowError` and the sub still returns an
		// empty string.
		try {
			__main_dz.SoftReset();
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_acceptsoft_click");
			return "";
		}
	}

	/// <summary>
	/// Each library object is removed before being added, so `htControls.Add` cannot throw on a
	/// repeat run. It is then registered once in `htShemotAzamim`, which is keyed by object and
	/// holds its name.
	/// </summary>
	private string __main_app_start() {
		try {
			htControls.Remove("__main_dz");
			__main_dz = new lorsaRel.lorsaRel();
			htControls.Add("__main_dz", __main_dz);
			if (!CEnhancedObject.htShemotAzamim.Contains(__main_dz))
				CEnhancedObject.htShemotAzamim.Add(__main_dz, "__main_dz");

			htControls.Remove("__main_hw");
			__main_hw = new System.Hardware();
			htControls.Add("__main_hw", __main_hw);
			if (!CEnhancedObject.htShemotAzamim.Contains(__main_hw))
				CEnhancedObject.htShemotAzamim.Add(__main_hw, "__main_hw");

			htControls.Remove("__main_fmlib");
			// `GetControlStringOrRef` must return a `Form` here, otherwise the cast throws and
			// `ShowError` reports it. This is why `initialize` has to run first.
			__main_fmlib = new FormLib.FormLib((Form)CEnhancedObject.GetControlStringOrRef("main", "Form1"), this);
			htControls.Add("__main_fmlib", __main_fmlib);
			if (!CEnhancedObject.htShemotAzamim.Contains(__main_fmlib))
				CEnhancedObject.htShemotAzamim.Add(__main_fmlib, "__main_fmlib");

			// Full screen is set before the form is shown, so it appears already full size.
			__main_fmlib.FullScreen(true);
			__main_form1.show();
			return "";
		}
		catch (Exception e) {
			ShowError(e, "__main_app_start");
			return "";
		}
	}

	/// <summary>
	/// Registers the ten subs, then builds the form and its controls. Each control is added both to
	/// the form's `Controls` and to `htControls` under its name.
	/// </summary>
	private void initialize() {
		htSubs.Add("__main_app_start", new del0(__main_app_start));
		htSubs.Add("__main_acceptsoft_click", new del0(__main_acceptsoft_click));
		htSubs.Add("__main_info_buttondown", new del0(__main_info_buttondown));
		htSubs.Add("__main_cancelsoft_click", new del0(__main_cancelsoft_click));
		htSubs.Add("__main_btncancel_buttondown", new del0(__main_btncancel_buttondown));
		htSubs.Add("__main_info_buttonup", new del0(__main_info_buttonup));
		htSubs.Add("__main_cancelss_click", new del0(__main_cancelss_click));
		htSubs.Add("__main_btnss_buttondown", new del0(__main_btnss_buttondown));
		htSubs.Add("__main_acceptss_click", new del0(__main_acceptss_click));
		htSubs.Add("__main_btnrestart_buttondown", new del0(__main_btnrestart_buttondown));

		__main_form1 = new CEnhancedForm(this);
		__main_form1.name = "__main_form1";
		__main_form1.Text = "Touch HD ShutDown";
		__main_form1.BackColor = Color.FromArgb(-16777216);
		// Paints the whole client area with the back colour on the form's own graphics surface.
		__main_form1.graphics.FillRectangle(new SolidBrush(__main_form1.BackColor), 0, 0, __main_form1.Width, __main_form1.Height);
		// The two labels below never call `AddEvents`, so only the form, the image buttons and the
		// image get event hooks.
		__main_form1.AddEvents();
		htControls.Add("__main_form1", __main_form1);

		// A 480x35 strip across the top whose press and release show and clear the bottom info
		// label.
		__main_info = new CEnhancedImageButton(this);
		__main_info.name = "__main_info";
		__main_info.Left = 0;
		__main_info.Top = 0;
		__main_info.Width = 480;
		__main_info.Height = 35;
		__main_info.Text = "";
		__main_info.BackColor = Color.FromArgb(-16777216);
		__main_info.ForeColor = Color.FromArgb(-16777216);
		__main_info.imageMode = "cCenterImage";
		__main_info.Transparent = false;
		__main_info.Enabled = true;
		__main_info.Visible = true;
		__main_info.Font = new Font(__main_info.Font.Name, 9f, __main_info.Font.Style);
		__main_info.AddEvents();
		__main_form1.Controls.Add(__main_info);
		htControls.Add("__main_info", __main_info);

		__main_infolabel = new CEnhancedLabel(this);
		__main_infolabel.name = "__main_infolabel";
		__main_infolabel.Left = 20;
		__main_infolabel.Top = 710;
		__main_infolabel.Width = 415;
		__main_infolabel.Height = 25;
		__main_infolabel.Text = "";
		__main_infolabel.BackColor = Color.FromArgb(-16777216);
		__main_infolabel.ForeColor = Color.FromArgb(-1);
		__main_infolabel.Enabled = true;
		__main_infolabel.Visible = true;
		__main_infolabel.Font = new Font(__main_infolabel.Font.Name, 6f, __main_infolabel.Font.Style);
		__main_form1.Controls.Add(__main_infolabel);
		htControls.Add("__main_infolabel", __main_infolabel);

		// The cancel pairs share one spot at (280, 430) and the accept pairs share another at
		// (370, 430), 50x50 each. All four start hidden, and the buttondown handlers show one pair
		// at a time.
		__main_cancelsoft = new CEnhancedImageButton(this);
		__main_cancelsoft.name = "__main_cancelsoft";
		__main_cancelsoft.Left = 280;
		__main_cancelsoft.Top = 430;
		__main_cancelsoft.Width = 50;
		__main_cancelsoft.Height = 50;
		__main_cancelsoft.Text = "";
		__main_cancelsoft.BackColor = Color.FromArgb(-16777216);
		__main_cancelsoft.ForeColor = Color.FromArgb(-16777216);
		__main_cancelsoft.imageMode = "cCenterImage";
		__main_cancelsoft.Transparent = true;
		__main_cancelsoft.Enabled = true;
		__main_cancelsoft.Visible = false;
		__main_cancelsoft.MyBitmap = Other.GetBitmapFromResource("b4p.Close.png");
		__main_cancelsoft.Font = new Font(__main_cancelsoft.Font.Name, 9f, __main_cancelsoft.Font.Style);
		__main_cancelsoft.AddEvents();
		__main_form1.Controls.Add(__main_cancelsoft);
		htControls.Add("__main_cancelsoft", __main_cancelsoft);

		__main_cancelss = new CEnhancedImageButton(this);
		__main_cancelss.name = "__main_cancelss";
		__main_cancelss.Left = 280;
		__main_cancelss.Top = 430;
		__main_cancelss.Width = 50;
		__main_cancelss.Height = 50;
		__main_cancelss.Text = "";
		__main_cancelss.BackColor = Color.FromArgb(-16777216);
		__main_cancelss.ForeColor = Color.FromArgb(-16777216);
		__main_cancelss.imageMode = "cCenterImage";
		__main_cancelss.Transparent = true;
		__main_cancelss.Enabled = true;
		__main_cancelss.Visible = false;
		__main_cancelss.MyBitmap = Other.GetBitmapFromResource("b4p.Close.png");
		__main_cancelss.Font = new Font(__main_cancelss.Font.Name, 9f, __main_cancelss.Font.Style);
		__main_cancelss.AddEvents();
		__main_form1.Controls.Add(__main_cancelss);
		htControls.Add("__main_cancelss", __main_cancelss);

		__main_acceptsoft = new CEnhancedImageButton(this);
		__main_acceptsoft.name = "__main_acceptsoft";
		__main_acceptsoft.Left = 370;
		__main_acceptsoft.Top = 430;
		__main_acceptsoft.Width = 50;
		__main_acceptsoft.Height = 50;
		__main_acceptsoft.Text = "";
		__main_acceptsoft.BackColor = Color.FromArgb(-16777216);
		__main_acceptsoft.ForeColor = Color.FromArgb(-16777216);
		__main_acceptsoft.imageMode = "cCenterImage";
		__main_acceptsoft.Transparent = true;
		__main_acceptsoft.Enabled = true;
		__main_acceptsoft.Visible = false;
		__main_acceptsoft.MyBitmap = Other.GetBitmapFromResource("b4p.Select.png");
		__main_acceptsoft.Font = new Font(__main_acceptsoft.Font.Name, 9f, __main_acceptsoft.Font.Style);
		__main_acceptsoft.AddEvents();
		__main_form1.Controls.Add(__main_acceptsoft);
		htControls.Add("__main_acceptsoft", __main_acceptsoft);

		__main_acceptss = new CEnhancedImageButton(this);
		__main_acceptss.name = "__main_acceptss";
		__main_acceptss.Left = 370;
		__main_acceptss.Top = 430;
		__main_acceptss.Width = 50;
		__main_acceptss.Height = 50;
		__main_acceptss.Text = "";
		__main_acceptss.BackColor = Color.FromArgb(-16777216);
		__main_acceptss.ForeColor = Color.FromArgb(-16777216);
		__main_acceptss.imageMode = "cCenterImage";
		__main_acceptss.Transparent = true;
		__main_acceptss.Enabled = true;
		__main_acceptss.Visible = false;
		__main_acceptss.MyBitmap = Other.GetBitmapFromResource("b4p.Select.png");
		__main_acceptss.Font = new Font(__main_acceptss.Font.Name, 9f, __main_acceptss.Font.Style);
		__main_acceptss.AddEvents();
		__main_form1.Controls.Add(__main_acceptss);
		htControls.Add("__main_acceptss", __main_acceptss);

		// The prompt label sits left of the confirm pairs at the same height, and the confirm and
		// cancel handlers set and clear its text.
		__main_message = new CEnhancedLabel(this);
		__main_message.name = "__main_message";
		__main_message.Left = 60;
		__main_message.Top = 445;
		__main_message.Width = 225;
		__main_message.Height = 30;
		__main_message.Text = "";
		__main_message.BackColor = Color.FromArgb(-16777216);
		__main_message.ForeColor = Color.FromArgb(-1);
		__main_message.Enabled = true;
		__main_message.Visible = true;
		__main_message.Font = new Font(__main_message.Font.Name, 9f, __main_message.Font.Style);
		__main_form1.Controls.Add(__main_message);
		htControls.Add("__main_message", __main_message);

		// The three large 100x100 buttons sit in one row at top 320, with shutdown at left 60,
		// restart at 188 and cancel at 315.
		__main_btncancel = new CEnhancedImageButton(this);
		__main_btncancel.name = "__main_btncancel";
		__main_btncancel.Left = 315;
		__main_btncancel.Top = 320;
		__main_btncancel.Width = 100;
		__main_btncancel.Height = 100;
		__main_btncancel.Text = "";
		__main_btncancel.BackColor = Color.FromArgb(-2830136);
		__main_btncancel.ForeColor = Color.FromArgb(-16777216);
		__main_btncancel.imageMode = "cCenterImage";
		__main_btncancel.Transparent = true;
		__main_btncancel.Enabled = true;
		__main_btncancel.Visible = true;
		__main_btncancel.MyBitmap = Other.GetBitmapFromResource("b4p.cancel.jpg");
		__main_btncancel.Font = new Font(__main_btncancel.Font.Name, 9f, __main_btncancel.Font.Style);
		__main_btncancel.AddEvents();
		__main_form1.Controls.Add(__main_btncancel);
		htControls.Add("__main_btncancel", __main_btncancel);

		__main_btnrestart = new CEnhancedImageButton(this);
		__main_btnrestart.name = "__main_btnrestart";
		__main_btnrestart.Left = 188;
		__main_btnrestart.Top = 320;
		__main_btnrestart.Width = 100;
		__main_btnrestart.Height = 100;
		__main_btnrestart.Text = "";
		__main_btnrestart.BackColor = Color.FromArgb(-2830136);
		__main_btnrestart.ForeColor = Color.FromArgb(-16777216);
		__main_btnrestart.imageMode = "cCenterImage";
		__main_btnrestart.Transparent = true;
		__main_btnrestart.Enabled = true;
		__main_btnrestart.Visible = true;
		__main_btnrestart.MyBitmap = Other.GetBitmapFromResource("b4p.restart100x100.jpg");
		__main_btnrestart.Font = new Font(__main_btnrestart.Font.Name, 9f, __main_btnrestart.Font.Style);
		__main_btnrestart.AddEvents();
		__main_form1.Controls.Add(__main_btnrestart);
		htControls.Add("__main_btnrestart", __main_btnrestart);

		__main_btnss = new CEnhancedImageButton(this);
		__main_btnss.name = "__main_btnss";
		__main_btnss.Left = 60;
		__main_btnss.Top = 320;
		__main_btnss.Width = 100;
		__main_btnss.Height = 100;
		__main_btnss.Text = "";
		__main_btnss.BackColor = Color.FromArgb(-2830136);
		__main_btnss.ForeColor = Color.FromArgb(-16777216);
		__main_btnss.imageMode = "cCenterImage";
		__main_btnss.Transparent = true;
		__main_btnss.Enabled = true;
		__main_btnss.Visible = true;
		__main_btnss.MyBitmap = Other.GetBitmapFromResource("b4p.shutdown100x100.jpg");
		__main_btnss.Font = new Font(__main_btnss.Font.Name, 9f, __main_btnss.Font.Style);
		__main_btnss.AddEvents();
		__main_form1.Controls.Add(__main_btnss);
		htControls.Add("__main_btnss", __main_btnss);

		// Sized 480x800 at the origin, this covers the whole form. Being added last puts it at the
		// bottom of the WinForms z-order, so it stays behind the controls added before it.
		__main_image1 = new CEnhancedImage(this);
		__main_image1.name = "__main_image1";
		__main_image1.Left = 0;
		__main_image1.Top = 0;
		__main_image1.Width = 480;
		__main_image1.Height = 800;
		__main_image1.BackColor = Color.FromArgb(-657956);
		__main_image1.Enabled = true;
		__main_image1.Visible = true;
		__main_image1.MyImageMode = "cCenterImage";
		__main_image1.MyBitmap = Other.GetBitmapFromResource("b4p.hd_back.jpg");
		__main_image1.AddEvents();
		__main_form1.Controls.Add(__main_image1);
		htControls.Add("__main_image1", __main_image1);
	}

	/// <summary>
	/// Sub signatures taking zero to three string arguments and returning a string. Every sub
	/// registered in `htSubs` uses the zero-argument form and returns an empty string.
	/// </summary>
	public delegate string del0();
	public delegate string del1(string a);
	public delegate string del2(string a, string b);
	public delegate string del3(string a, string b, string c);
	/// <summary>
	/// Passing false turns off user overrides, so formatting and parsing with this culture do not
	/// follow the device's regional settings.
	/// </summary>
	public static CultureInfo cul = new CultureInfo("en-US", false);

}
}
