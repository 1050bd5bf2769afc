// The program's own runtime beside b4p.cs: the objects table, the embedded pictures, and the types
// that b4p.cs names.
using System;
using System.Collections;
using System.Drawing;
using System.Reflection;

namespace Dbasic {

public interface IStream {
	void Close();
}

public class CCompareNumbers {
}

public class CEnhancedObject {
	private readonly b4p b4p;
	// Each object to its name.
	public Hashtable htShemotAzamim = new Hashtable();

	public CEnhancedObject(b4p b4p) {
		this.b4p = b4p;
	}

	/// <summary>
	/// The object registered in htControls as "__module_name" in lower case, else the string itself.
	/// </summary>
	public object GetControlStringOrRef(string module, string name) {
		return b4p.htControls[("__" + module + "_" + name).ToLowerInvariant()] ?? name;
	}

	/// <summary>
	/// Connects the object's event of that name to the sub registered in htSubs.
	/// </summary>
	public void AddRunTimeEvent(object obj, string name, string eventName, string subName) {
		EventInfo eventInfo = obj.GetType().GetEvent(eventName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
		eventInfo.AddEventHandler(obj, Delegate.CreateDelegate(eventInfo.EventHandlerType, new SubCall(b4p, subName), typeof(SubCall).GetMethod("Run")));
	}

	private class SubCall {
		private readonly b4p b4p;
		private readonly string subName;

		public SubCall(b4p b4p, string subName) {
			this.b4p = b4p;
			this.subName = subName;
		}

		public void Run(object sender, EventArgs e) {
			((b4p.del0)b4p.htSubs[subName])();
		}
	}
}

public class Other {
	public Other(b4p b4p) {
	}

	public Bitmap GetBitmapFromResource(string name) {
		return new Bitmap(typeof(b4p).Assembly.GetManifestResourceStream(name));
	}
}
}
