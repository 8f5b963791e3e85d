using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace IronCADCOMInterop
{
	/// <summary>
	/// COM type-equivalence enum. The values must match the host type library.
	/// </summary>
	[Serializable, TypeIdentifier("3DE03008-922D-11CF-AC2E-00A024581E5C", "IronCADCOMInterop.EyeAddOnComponentVariables")]
	public enum EyeAddOnComponentVariables
	{
		triClassID = 1
	}
}
