/*
 * Declares the host's application-options COM interface by its GUID, so that a COM object cast to
 * it can return its directory options object through a single getter.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace interop.ICApiIronCAD
{
	/// <summary>
	/// Partial COM interface. Directories is read-only here.
	/// </summary>
	[ComImport, Guid("635694A5-0A8D-4711-9D89-3D944122DD54")]
	public interface IZBaseAppOptions
	{
		[DispId(3)]
		ZDirectoriesOptions Directories
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}
	}
}
