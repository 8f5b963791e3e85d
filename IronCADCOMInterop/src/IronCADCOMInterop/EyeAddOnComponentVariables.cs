/*
 * Numbers the add-on component variables; its only member, triClassID, has the value 1.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace IronCADCOMInterop
{
	[Serializable]
	public enum EyeAddOnComponentVariables
	{
		triClassID = 1
	}
}
