/*
 * Each selection kind is a distinct power of two, so kinds combine bitwise without clashing; for
 * example triShape | triFace is 3.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace IronCADCOMInterop
{
	[Serializable]
	public enum EyeSelectedItemsTypes
	{
		triShape = 1,
		triFace = 2,
		triSolidFaces = 4,
		triSolidEdges = 8,
		triSolidVertices = 16,
		triTreeShape = 32
	}
}
