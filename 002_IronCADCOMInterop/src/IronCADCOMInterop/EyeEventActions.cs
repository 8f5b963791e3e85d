using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace IronCADCOMInterop
{
	/// <summary>
	/// Event action codes. The values are fixed by the host type library.
	/// </summary>
	[Serializable, TypeIdentifier("3DE03008-922D-11CF-AC2E-00A024581E5C", "IronCADCOMInterop.EyeEventActions")]
	public enum EyeEventActions
	{
		triDefault = 1,
		triEditProperties = 2,
		triEditText = 3,
		triEditEmbeddedObject = 4,
		triExecuteAddOn = 5
	}
}
