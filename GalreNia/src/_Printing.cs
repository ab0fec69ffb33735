using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GalreNia
{
	[ComImport, Guid("3f7937b7-9378-47bc-82ff-cd334974ae83"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _Printing
	{
		/// <summary>
		/// Holds the 482 vtable slots before Test (the runtime reads the count from the name's
		/// end) so later methods land on the right vtable offsets; removing it shifts every call.
		/// </summary>
		[SpecialName]
		void _VtblGap7_482();

		/// <summary>
		/// Order and DISPIDs must match PrintingClass and the type library, or calls reach the
		/// wrong method.
		/// </summary>
		[DispId(1610809346), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		object Test();

		[DispId(1610809347), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		object PrinterList();

		[DispId(1610809348), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		object PrinterName([MarshalAs(UnmanagedType.Struct), In, Out] ref object txt);

		[DispId(1610809349), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		object PrintIt([MarshalAs(UnmanagedType.Struct), In, Out] ref object txt);
	}
}
