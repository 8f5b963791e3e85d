/*
 * Selects position and anchor variables by number; Utils.GetShapeRotation passes members 4 to 7.
 * No member has 8, so triMirror is 9.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace IronCADCOMInterop
{
	[Serializable]
	public enum EyePositionAndAnchorComponentVariables
	{
		triX = 1,
		triY = 2,
		triZ = 3,
		triRotX = 4,
		triRotY = 5,
		triRotZ = 6,
		triRotAngle = 7,
		triMirror = 9
	}
}
