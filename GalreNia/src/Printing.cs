using System.Runtime.InteropServices;

namespace GalreNia
{
	/// <summary>
	/// The coclass interface: New Printing() creates a PrintingClass.
	/// </summary>
	[ComImport, Guid("3f7937b7-9378-47bc-82ff-cd334974ae83"), CoClass(typeof(PrintingClass))]
	public interface Printing : _Printing, __Printing_Event
	{
	}
}
