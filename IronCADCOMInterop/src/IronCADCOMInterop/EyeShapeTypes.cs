/*
 * Numbers sixteen shape kinds from 1 to 16 with no gaps: groups, facets, compounds, sweeps,
 * extrusions, turns, lofts, B-rep, profiles, bevels, complex shapes and several sheet-metal forms.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace IronCADCOMInterop
{
	[Serializable]
	public enum EyeShapeTypes
	{
		triGroupShape = 1,
		triFacetShape = 2,
		triCompoundShape = 3,
		triGeneralSweepShape = 4,
		triExtrudeShape = 5,
		triTurnShape = 6,
		triLoftShape = 7,
		triBrepShape = 8,
		triProfileShape = 9,
		triEdgeBevelShape = 10,
		triSheetMetalExtrudeShape = 11,
		triComplexShape = 12,
		triSheetMetalFormShape = 13,
		triSheetMetalBendShape = 14,
		triSMCurvedStockShape = 15,
		triSMConicShape = 16
	}
}
