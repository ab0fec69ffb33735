using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;

namespace GalreNia
{
	internal sealed partial class __Printing_EventProvider : __Printing_Event, IDisposable
	{
		private UCOMIConnectionPointContainer m_ConnectionPointContainer;
		private ArrayList m_aEventSinkHelpers;
		private UCOMIConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			UCOMIConnectionPoint uCOMIConnectionPoint = null;
			Guid gUID_Printing_Event = new Guid(new byte[]
			{
				44,
				149,
				45,
				112,
				217,
				180,
				19,
				79,
				151,
				22,
				83,
				74,
				149,
				242,
				73,
				10
			});
			// Init must run before any sink is added; the connection point it finds carries every
			// event subscription.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref gUID_Printing_Event, out uCOMIConnectionPoint);
			this.m_ConnectionPoint = uCOMIConnectionPoint;
			// Keeps the sink helpers alive so the component's callbacks stay reachable until they
			// are unadvised.
			this.m_aEventSinkHelpers = new ArrayList();
		}

		public __Printing_EventProvider(object RCWconnectionPointContainerToWrap)
		{
			// The cast throws InvalidCastException when the wrapped object does not expose
			// connection points.
			this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer)RCWconnectionPointContainerToWrap;
		}

		public void Dispose()
		{
			// Runs the finalizer on purpose so cleanup shares one path, then suppresses the later
			// finalizer call.
			typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
