/*
 * Face queries keyed by an integer face id: a mid point and direction, the SurfaceType indexer,
 * and the outer and inner edge ids.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace interop.ICApiIronCAD
{
	[ComImport, Guid("690AB7C3-C247-4391-BCF9-C04E3B2DCF4B")]
	public interface IZBodyFace
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
		void GetFaceMidInfo([In] int lFaceId, [MarshalAs(UnmanagedType.Interface)] out ZMathPoint ppiMidPt, [MarshalAs(UnmanagedType.Interface)] out ZMathVector ppiMidDir);

		[IndexerName("SurfaceType")]
		[DispId(12)]
		eZSurfaceType this[[In] int lFaceId]
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(12)]
			get;
		}

		/// <summary>
		/// UnmanagedType.Struct marshals the VARIANT result as object, so callers must convert it
		/// themselves.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(19)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetOuterEdgeIds([In] int lFaceId);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(20)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetInnerEdgeIds([In] int lFaceId);
	}
}
