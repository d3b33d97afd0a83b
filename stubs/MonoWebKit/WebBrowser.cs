// Stand-in for a page renderer (see README). Mono's WebBrowser control has no page engine here;
// with MONO_BROWSER_ENGINE=webkit it loads the type Mono.WebKit.WebBrowser from an assembly named
// mono-webkit. This one renders nothing: navigating to a page only reports that the page was
// started, committed and finished, so the control reaches its Complete state.
// It is C#, not Visual Basic, because Visual Basic refuses to declare the CreateNewWindow event,
// whose delegate returns a value (BC31084).
#pragma warning disable 67
using System;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
	public class WebBrowser : IWebBrowser, INavigation
	{
		public bool Load (IntPtr handle, int width, int height) { return true; }
		public void Shutdown () { }
		public void FocusIn (FocusOption focus) { }
		public void FocusOut () { }
		public void Activate () { }
		public void Deactivate () { }
		public void Resize (int width, int height) { }
		public void Render (byte[] data) { }
		public void Render (string html) { }
		public void Render (string html, string uri, string contentType) { }
		public void ExecuteScript (string script) { }
		public bool Initialized { get { return true; } }
		public IWindow Window { get { return null; } }
		public IDocument Document { get { return null; } }
		public bool Offline { get; set; }
		public INavigation Navigation { get { return this; } }

		public event NodeEventHandler KeyDown, KeyPress, KeyUp, MouseClick, MouseDoubleClick,
			MouseDown, MouseEnter, MouseLeave, MouseMove, MouseUp;
		public event EventHandler Focus;
		public event CreateNewWindowEventHandler CreateNewWindow;
		public event AlertEventHandler Alert;
		public event LoadStartedEventHandler LoadStarted;
		public event LoadCommitedEventHandler LoadCommited;
		public event ProgressChangedEventHandler ProgressChanged;
		public event LoadFinishedEventHandler LoadFinished;
		public event StatusChangedEventHandler StatusChanged;
		public event SecurityChangedEventHandler SecurityChanged;
		public event ContextMenuEventHandler ContextMenuShown;
		public event NavigationRequestedEventHandler NavigationRequested;

		public bool CanGoBack { get { return false; } }
		public bool CanGoForward { get { return false; } }
		public bool Back () { return false; }
		public bool Forward () { return false; }
		public void Home () { }
		public void Reload () { }
		public void Reload (ReloadOption option) { }
		public void Stop () { }
		public void Go (int index) { }
		public void Go (int index, bool relative) { }
		public void Go (string url, LoadFlags flags) { Go (url); }
		public int HistoryCount { get { return 0; } }

		public void Go (string url)
		{
			if (LoadStarted != null)
				LoadStarted (this, new LoadStartedEventArgs (url, null));
			if (LoadCommited != null)
				LoadCommited (this, new LoadCommitedEventArgs (url));
			if (LoadFinished != null)
				LoadFinished (this, new LoadFinishedEventArgs (url));
		}
	}
}
