// The program's own controls beside b4p.cs. Each control that raises events connects them to the
// subs registered in b4p.htSubs as name + "_" + event.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Dbasic.EnhancedControls {

public interface IEnhancedControl {
	void AddRunTimeEvent(string eventName, string subName);
}

static class ControlEvents {
	/// <summary>
	/// Connects each event that has a registered sub; the others stay unconnected.
	/// </summary>
	public static void AddEvents(IEnhancedControl control, b4p b4p, string name) {
		foreach (string eventName in new string[] { "click", "buttondown", "buttonup" })
			if (b4p.htSubs.Contains(name + "_" + eventName))
				control.AddRunTimeEvent(eventName, name + "_" + eventName);
	}

	/// <summary>
	/// The control's own event: buttondown is MouseDown, buttonup is MouseUp, click is Click.
	/// </summary>
	public static string ControlEvent(string eventName) {
		switch (eventName.ToLowerInvariant()) {
			case "buttondown": return "MouseDown";
			case "buttonup": return "MouseUp";
			default: return eventName;
		}
	}
}

public class CEnhancedForm : Form, IEnhancedControl {
	private readonly b4p b4p;
	public string name;
	private readonly Bitmap buffer = new Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height);
	// Draws on the form's buffer, which the form paints behind its controls.
	public readonly Graphics graphics;

	public CEnhancedForm(b4p b4p) {
		this.b4p = b4p;
		graphics = Graphics.FromImage(buffer);
	}

	public void AddEvents() {
		ControlEvents.AddEvents(this, b4p, name);
	}

	public void AddRunTimeEvent(string eventName, string subName) {
		b4p.CEnhancedObject.AddRunTimeEvent(this, name, ControlEvents.ControlEvent(eventName), subName);
	}

	/// <summary>
	/// The first form shown is the main form, which the constructor's Application.Run shows.
	/// </summary>
	public void show() {
		if (b4p.mainForm == null)
			b4p.mainForm = b4p.shownForm = this;
		else
			Show();
	}

	public void close() {
		Close();
	}

	protected override void OnPaintBackground(PaintEventArgs e) {
		base.OnPaintBackground(e);
		e.Graphics.DrawImage(buffer, 0, 0);
	}

	protected override void OnClosed(EventArgs e) {
		base.OnClosed(e);
		if (this == b4p.mainForm)
			b4p.CloseProgram();
	}
}

/// <summary>
/// A control that shows MyBitmap: centred in the mode "cCenterImage", else from its corner.
/// </summary>
public class CEnhancedPicture : Control, IEnhancedControl {
	private readonly b4p b4p;
	public string name;
	public Bitmap MyBitmap;

	public CEnhancedPicture(b4p b4p) {
		this.b4p = b4p;
	}

	public void AddEvents() {
		ControlEvents.AddEvents(this, b4p, name);
	}

	public void AddRunTimeEvent(string eventName, string subName) {
		b4p.CEnhancedObject.AddRunTimeEvent(this, name, ControlEvents.ControlEvent(eventName), subName);
	}

	/// <summary>
	/// A transparent picture is drawn with b4p.transColor as its transparent colour.
	/// </summary>
	protected void DrawBitmap(Graphics graphics, string imageMode, bool transparent) {
		if (MyBitmap == null)
			return;
		Rectangle place = new Rectangle(Point.Empty, MyBitmap.Size);
		if (imageMode == "cCenterImage")
			place.Offset((Width - MyBitmap.Width) / 2, (Height - MyBitmap.Height) / 2);
		using (ImageAttributes attributes = new ImageAttributes()) {
			if (transparent)
				attributes.SetColorKey(b4p.transColor, b4p.transColor);
			graphics.DrawImage(MyBitmap, place, 0, 0, MyBitmap.Width, MyBitmap.Height, GraphicsUnit.Pixel, attributes);
		}
	}
}

public class CEnhancedImageButton : CEnhancedPicture {
	public string imageMode;
	public bool Transparent;

	public CEnhancedImageButton(b4p b4p) : base(b4p) {
	}

	protected override void OnPaint(PaintEventArgs e) {
		DrawBitmap(e.Graphics, imageMode, Transparent);
	}
}

public class CEnhancedImage : CEnhancedPicture {
	public string MyImageMode;

	public CEnhancedImage(b4p b4p) : base(b4p) {
	}

	protected override void OnPaint(PaintEventArgs e) {
		DrawBitmap(e.Graphics, MyImageMode, false);
	}
}

public class CEnhancedLabel : Label {
	public string name;

	public CEnhancedLabel(b4p b4p) {
	}
}
}
