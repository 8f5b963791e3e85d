/*
 * COM application interface, bound by its GUID, that Utils casts the late-bound application object
 * to so it can read ActiveDoc.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace interop.ICApiIronCAD
{
	[ComImport, Guid("A5B9AF7D-228B-4ED1-BA42-D51318F7EA20")]
	public interface IZBaseApp
	{
		[DispId(5)]
		IZDoc ActiveDoc
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
			[param: MarshalAs(UnmanagedType.Interface), In]
			set;
		}
		/// <summary>
		/// Frame is read-only and has no DispId or marshaling attribute, unlike ActiveDoc.
		/// </summary>
		IZFrame Frame { get; }
	}
}
