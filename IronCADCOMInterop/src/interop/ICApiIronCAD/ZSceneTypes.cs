using System.Runtime.InteropServices;
namespace interop.ICApiIronCAD
{
	/// <summary>
	/// Interop types the add-in calls that the declarations above lack: coclass names the interfaces
	/// return, the scene document, its selection and IronCAD's frame. Only the members called.
	/// Lengths are metres, points and directions are in the part's own coordinates.
	/// </summary>
	public interface ZMathPoint : IZMathPoint { }
	public interface ZMathVector : IZMathVector { }
	public interface ZEdge : IZEdgeCurve { }
	public interface ZDirectoriesOptions : IZDirectoriesOptions { }

	/// <summary>16 values, row-major, row 3 the translation (a point is a row vector).</summary>
	public interface ZMathMatrix
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetMatrixData();
	}

	/// <summary>A part's body; it also answers IZBodyFace and IZBodyEdge.</summary>
	public interface ZBody
	{
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetFaceIds();
		double GetFaceArea(int lFaceId);
	}

	public interface IZFrame
	{
		int HWND { get; }
		void GetWindowRect(out int plLeft, out int plTop, out int plRight, out int plBottom);
	}

	/// <summary>The active document; it also answers IZDoc, IZSceneDocProperty and IZSceneDocUtility.</summary>
	public interface IZSceneDoc
	{
		IZSelectionMgr SelectionMgr { get; }
		/// <summary>Array of the document's parts (IZPart).</summary>
		[return: MarshalAs(UnmanagedType.Struct)]
		object GetParts();
	}

	/// <summary>
	/// SelectionFilter: 0 faces, 1 2D profiles, 2 parts. A selected face is its part and face id; a
	/// selected profile is its extrude feature (IZExtrudeFeature, IZElement) and face id -1.
	/// </summary>
	public interface IZSelectionMgr
	{
		int SelectionFilter { get; set; }
		int Count { get; }
		void GetSelection(int lIndex, [MarshalAs(UnmanagedType.IDispatch)] out object ppiElement, out int plFaceId);
		void AddToSelection([MarshalAs(UnmanagedType.IDispatch)] object piElement, int lFaceId);
		void RemoveAllFromSelection();
	}

	public enum eZMassUnit { zMassUnit_g = 0, zMassUnit_kg = 1, zMassUnit_oz = 2, zMassUnit_lb = 3 }
	public enum eZAngleUnit { zAngleUnit_Degree = 0, zAngleUnit_Radian = 1 }
}
