// Replacement of the FormLib library: FullScreen(true) makes the form borderless and covering its
// whole screen; FullScreen(false) gives its frame back.
using System.Windows.Forms;

namespace FormLib {

public class FormLib {
	private readonly Form form;

	public FormLib(Form form, object program) {
		this.form = form;
	}

	public void FullScreen(bool on) {
		form.FormBorderStyle = on ? FormBorderStyle.None : FormBorderStyle.Sizable;
		if (on) {
			form.StartPosition = FormStartPosition.Manual;
			form.Bounds = Screen.FromControl(form).Bounds;
		}
	}
}
}
