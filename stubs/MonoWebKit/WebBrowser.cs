// Stand-in for the browser engine behind Mono's WebBrowser control, which Mono loads from the
// assembly "mono-webkit" when MONO_BROWSER_ENGINE=webkit. It is no renderer: it draws nothing and
// runs no script. Navigation.Go fetches the page over HTTP (through http_proxy, as WebClient does)
// and raises LoadStarted, LoadCommited and LoadFinished on the thread that called Load, the UI
// thread, as a real engine does; like a real engine it refuses a navigation from another thread.
// The loaded document answers its Url and nothing else.
using System;
using System.Net;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using System.Windows.Forms;
using Mono.WebBrowser;
using Mono.WebBrowser.DOM;

namespace Mono.WebKit
{
	public sealed class WebBrowser : IWebBrowser, INavigation
	{
		private Control owner;
		private int navigations;

		public bool Load(IntPtr handle, int width, int height)
		{
			owner = Control.FromHandle(handle);
			return owner != null;
		}

		public bool Initialized
		{
			get { return owner != null; }
		}

		public IDocument Document { get; private set; }

		public INavigation Navigation
		{
			get { return this; }
		}

		public IWindow Window
		{
			get { return null; }
		}

		public bool Offline { get; set; }

		public void Go(string address)
		{
			if (owner.InvokeRequired)
			{
				throw new InvalidOperationException("The browser was called from a thread other than its own.");
			}
			int navigation = Interlocked.Increment(ref navigations);
			ThreadPool.QueueUserWorkItem(delegate
			{
				try
				{
					new WebClient().DownloadString(address);
				}
				catch (WebException)
				{
					// As a browser shows its error page, the navigation still completes.
				}
				try
				{
					owner.BeginInvoke((MethodInvoker)delegate { Loaded(navigation, address); });
				}
				catch (InvalidOperationException)
				{
					// The control was closed while the page loaded.
				}
			});
		}

		private void Loaded(int navigation, string address)
		{
			if (navigation != navigations)
			{
				return;
			}
			if (LoadStarted != null) LoadStarted(this, new LoadStartedEventArgs(address, ""));
			Document = (IDocument)new LoadedDocument(address).GetTransparentProxy();
			if (LoadCommited != null) LoadCommited(this, new LoadCommitedEventArgs(address));
			if (LoadFinished != null) LoadFinished(this, new LoadFinishedEventArgs(address));
		}

		public void Go(string address, LoadFlags flags)
		{
			Go(address);
		}

		// Mono's WebBrowser reloads on every repaint (Refresh); with nothing drawn there is nothing to reload.
		public void Reload() { }
		public void Reload(ReloadOption option) { }
		public void Shutdown() { }
		public void FocusIn(FocusOption focus) { }
		public void FocusOut() { }
		public void Activate() { }
		public void Deactivate() { }
		public void Resize(int width, int height) { }
		public void Render(byte[] data) { }
		public void Render(string html) { }
		public void Render(string html, string uri, string contentType) { }
		public void ExecuteScript(string script) { }

		public bool CanGoBack { get { return false; } }
		public bool CanGoForward { get { return false; } }
		public int HistoryCount { get { return 0; } }
		public bool Back() { return false; }
		public bool Forward() { return false; }
		public void Home() { }
		public void Stop() { }
		public void Go(int offset) { }
		public void Go(int offset, bool relative) { }

#pragma warning disable 67
		public event NodeEventHandler KeyDown, KeyPress, KeyUp, MouseClick, MouseDoubleClick, MouseDown, MouseEnter, MouseLeave, MouseMove, MouseUp;
		public event EventHandler Focus;
		public event CreateNewWindowEventHandler CreateNewWindow;
		public event AlertEventHandler Alert;
		public event ProgressChangedEventHandler ProgressChanged;
		public event StatusChangedEventHandler StatusChanged;
		public event SecurityChangedEventHandler SecurityChanged;
		public event ContextMenuEventHandler ContextMenuShown;
		public event NavigationRequestedEventHandler NavigationRequested;
#pragma warning restore 67
		public event LoadStartedEventHandler LoadStarted;
		public event LoadCommitedEventHandler LoadCommited;
		public event LoadFinishedEventHandler LoadFinished;

		/// <summary>
		/// A loaded page without a DOM: its Url is the address; every other member answers null.
		/// </summary>
		private sealed class LoadedDocument : RealProxy
		{
			private readonly string address;

			public LoadedDocument(string address) : base(typeof(IDocument))
			{
				this.address = address;
			}

			public override IMessage Invoke(IMessage message)
			{
				var call = (IMethodCallMessage)message;
				return new ReturnMessage(call.MethodName == "get_Url" ? address : null, null, 0, call.LogicalCallContext, call);
			}
		}
	}
}
