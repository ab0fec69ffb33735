/*
 * Managed sink for __Printing events, exposing no class interface to COM; its cookie starts at
 * zero.
 */
using System.Runtime.InteropServices;

namespace GalreNia
{
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class __Printing_SinkHelper : __Printing
	{
		public int m_dwCookie;

		internal __Printing_SinkHelper()
		{
			this.m_dwCookie = 0;
		}
	}
}
