/*
 * Edge queries on a body, each keyed by an integer edge id. The start, middle and end calls each
 * return a point and a direction through out parameters. The CurveType indexer gives the curve
 * kind, and GetEdge returns the edge object. In a ComImport interface the member order fixes the
 * vtable slots, so reordering members changes which method a call reaches.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace interop.ICApiIronCAD
{
	[ComImport, Guid("A84E04C5-CEF1-4C35-B8BA-FDB80835E6C6")]
	public interface IZBodyEdge
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		void GetEdgeMidInfo([In] int lEdgeID, [MarshalAs(UnmanagedType.Interface)] out ZMathPoint ppiMidPt, [MarshalAs(UnmanagedType.Interface)] out ZMathVector ppiMidDir);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		void GetEdgeStartInfo([In] int lEdgeID, [MarshalAs(UnmanagedType.Interface)] out ZMathPoint ppiStartPt, [MarshalAs(UnmanagedType.Interface)] out ZMathVector ppiStartDir);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
		void GetEdgeEndInfo([In] int lEdgeID, [MarshalAs(UnmanagedType.Interface)] out ZMathPoint ppiEndPt, [MarshalAs(UnmanagedType.Interface)] out ZMathVector ppiEndDir);

		/// <summary>
		/// IndexerName names this indexer CurveType instead of Item; it takes the edge id.
		/// </summary>
		[IndexerName("CurveType")]
		[DispId(9)]
		eZCurve3DType this[[In] int lEdgeID]
		{
			[MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
			get;
		}

		[MethodImpl(MethodImplOptions.InternalCall), DispId(14)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ZEdge GetEdge([In] int lEdgeID);
	}
}
