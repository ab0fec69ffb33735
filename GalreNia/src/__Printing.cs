using System.Runtime.InteropServices;

namespace GalreNia
{
	/// <summary>
	/// The component's event source; it declares no events.
	/// </summary>
	[ComImport, Guid("702d952c-b4d9-4f13-9716-534a95f2490a"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface __Printing
	{
	}
}
