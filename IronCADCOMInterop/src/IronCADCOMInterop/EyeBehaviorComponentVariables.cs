/*
 * Numbers the behavior component variables, move control and five event kinds, from 1 to 6 with no
 * gaps.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace IronCADCOMInterop
{
	[Serializable]
	public enum EyeBehaviorComponentVariables
	{
		triMoveControl = 1,
		triDropEvent = 2,
		triDoubleClickEvent = 3,
		triUpdateEvent = 4,
		triPreUpdateEvent = 5,
		triPostUpdateEvent = 6
	}
}
