/*
 * Declares a COM-created object whose members have no managed body: the runtime forwards each call
 * to the native component through the _Printing dual interface and passes arguments and results as
 * VARIANTs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GalreNia
{
	[ComImport, Guid("C0509852-DC72-4620-A975-0CCD0A851142"), ComSourceInterfaces("GalreNia.__Printing\0\0"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FControl)]
	public class PrintingClass : _Printing, Printing, __Printing_Event
	{
		/// <summary>
		/// Explicit, non-public implementation of the interface's gap member, so PrintingClass
		/// satisfies _Printing without exposing it as a callable method.
		/// </summary>
		extern void _Printing._VtblGap7_482();

		/// <summary>
		/// The dispatch IDs run from 1610809346 to 1610809349 and must match the native type
		/// library, and the returned VARIANT arrives as a boxed object.
		/// </summary>
		[DispId(1610809346), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object Test();

		[DispId(1610809347), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object PrinterList();

		[DispId(1610809348), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object PrinterName([MarshalAs(UnmanagedType.Struct), In, Out] ref object txt);

		[DispId(1610809349), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object PrintIt([MarshalAs(UnmanagedType.Struct), In, Out] ref object txt);
	}
}
