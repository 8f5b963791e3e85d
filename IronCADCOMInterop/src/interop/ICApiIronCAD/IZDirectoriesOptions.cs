/*
 * Exposes the working directory option as one read-write string; both accessors use DispId 1 and
 * pass the value as a BSTR.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace interop.ICApiIronCAD
{
	[ComImport, Guid("337BD882-154F-411C-B699-277F882CECDA")]
	public interface IZDirectoriesOptions
	{
		[DispId(1)]
		string Working
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
			[param: MarshalAs(UnmanagedType.BStr), In]
			set;
		}
	}
}
