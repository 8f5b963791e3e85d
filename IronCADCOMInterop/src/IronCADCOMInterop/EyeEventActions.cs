/*
 * Numbers the five event actions from 1 to 5, with triDefault as 1.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace IronCADCOMInterop
{
	[Serializable]
	public enum EyeEventActions
	{
		triDefault = 1,
		triEditProperties = 2,
		triEditText = 3,
		triEditEmbeddedObject = 4,
		triExecuteAddOn = 5
	}
}
