using System.Runtime.InteropServices;

namespace GalreNia
{
	/// <summary>
	/// The .NET event interface of __Printing; __Printing_EventProvider connects it.
	/// </summary>
	[ComEventInterface(typeof(__Printing), typeof(__Printing_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface __Printing_Event
	{
	}
}
