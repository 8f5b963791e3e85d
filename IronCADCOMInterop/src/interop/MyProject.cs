namespace BelmeTia.My
{
	/// <summary>VB's My.MyProject as Utils.cs reads it from C#: the computer's registry only.</summary>
	internal static class MyProject
	{
		internal static readonly Microsoft.VisualBasic.Devices.Computer Computer = new Microsoft.VisualBasic.Devices.Computer();
	}
}
