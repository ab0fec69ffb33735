/*
 * Links to the native object's outgoing __Printing events: the constructor keeps the connection
 * point container, and Init finds the matching connection point by GUID and starts an empty sink
 * list.
 */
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
			Guid guid = typeof(__Printing).GUID;
			this.m_ConnectionPointContainer.FindConnectionPoint(ref guid, out this.m_ConnectionPoint);
			this.m_aEventSinkHelpers = new ArrayList();
		}

		public __Printing_EventProvider(object RCWconnectionPointContainerToWrap)
		{
			// The cast throws InvalidCastException when the object lacks the container interface.
			this.m_ConnectionPointContainer = (UCOMIConnectionPointContainer)RCWconnectionPointContainerToWrap;
		}

		public void Dispose()
		{
			// Runs the instance's finalizer through reflection, then SuppressFinalize keeps the
			// garbage collector from running it again.
			typeof(object).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(this, null);
			GC.SuppressFinalize(this);
		}
	}
}
