/*
 * Static helpers for an add-in that drives a CAD host through COM. They read the language, install
 * folder and template folder from the current user's registry. They walk scene shapes through VB
 * late binding (NewLateBinding.LateGet), so a misspelled or missing member fails only at run time.
 * The rest is plane and 3D geometry on ICAOCommon vectors and matrices. GetMatrixFromShape relies
 * on GetShapeRotation, and GetVectorSignAngle relies on GetAngleBetweenTwoPoints, which relies on
 * Atn2; several methods catch every exception and return a default instead of throwing.
 */
using System;
using System.Linq;
using Microsoft.VisualBasic.CompilerServices;
using BelmeTia.My;
using ICAOCommon;
using interop.ICApiIronCAD;
using Microsoft.VisualBasic;
using Microsoft.Win32;
using System.Threading;
using System.Globalization;
using IronCADCOMInterop;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
namespace BelmeTia
{
    /// <summary>
    /// StandardModule marks the class as a VB module, so VB callers can use its static members
    /// without naming the class.
    /// </summary>
    [StandardModule]
    internal sealed class Utils
    {
        /// <summary>
        /// Sets the calling thread's UI culture from the Language registry value, so resources
        /// loaded later on this thread use that language; other threads keep their culture.
        /// </summary>
        public static void setActiveLanguage()
        {
            string language = "";
            try
            {
                RegistryKey registryKey = global::BelmeTia.My.MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\\\Prirevo\\\\IronPROXT\\\\");
                if (registryKey != null)
                    language = Conversions.ToString(registryKey.GetValue("Language"));
                registryKey?.Close();
                // VB CompareString treats null as equal to "", so a missing or empty value leaves
                // the culture as it was.
                if (Operators.CompareString(language, "", false) != 0)
                {
                    // An unknown culture name makes the CultureInfo constructor throw; the catch
                    // below discards the exception and the culture stays unchanged.
                    Thread.CurrentThread.CurrentUICulture = new CultureInfo(language);
                }
            }
            catch (Exception ex)
            {
                // SetProjectError and ClearProjectError set and then reset the VB Err state, so
                // the exception is recorded and then dropped.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }
        /// <summary>
        /// Returns ApplDir by opening one registry level at a time and closing each parent once its
        /// child is open. A missing key or an empty or missing value falls back to the fixed
        /// default folder. Registry exceptions are not caught here.
        /// </summary>
        public static string GetAppFolder()
        {
            string appFolder = null;
            RegistryKey registryKey = global::BelmeTia.My.MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software");
            if (registryKey != null)
            {
                RegistryKey parentKey = registryKey;
                registryKey = registryKey.OpenSubKey("Prirevo");
                parentKey.Close();
                if (registryKey != null)
                {
                    parentKey = registryKey;
                    registryKey = registryKey.OpenSubKey("IronPROXT");
                    parentKey.Close();
                    if (registryKey != null)
                        appFolder = Conversions.ToString(registryKey.GetValue("ApplDir"));
                    registryKey?.Close();
                }
            }
            // CompareString treats null as "", so a missing value also takes the default.
            if (Operators.CompareString(appFolder, "", false) == 0)
                appFolder = "C:\\IronPROXT\\";
            return appFolder;
        }
        /// <summary>
        /// Reads TemplateDir and expands only the literal %APPDATA% token to the roaming
        /// application data folder; other environment tokens stay as written. For example
        /// "%APPDATA%\X" becomes that folder followed by "\X". Any exception returns an empty
        /// string.
        /// </summary>
        public static string GetTemplateFolder()
        {
            string templateFolder;
            string text = "";
            try
            {
                RegistryKey registryKey = global::BelmeTia.My.MyProject.Computer.Registry.CurrentUser.OpenSubKey("Software\\\\Prirevo\\\\IronPROXT\\\\");
                if (registryKey != null)
                {
                    text = Conversions.ToString(registryKey.GetValue("TemplateDir"));
                    registryKey.Close();
                    if (text.Contains("%APPDATA%"))
                    {
                        string appData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData);
                        text = text.Replace("%APPDATA%", appData);
                    }
                }
                templateFolder = text;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                templateFolder = "";
                ProjectData.ClearProjectError();
            }
            return templateFolder;
        }
        /// <summary>
        /// Builds the shape's ancestry as names joined by carriage returns, outermost first, by
        /// climbing parents and prepending each name. The climb stops at the first parent whose
        /// SystemID is 0, and that parent's name is left out. Example: Bolt inside Asm, whose
        /// parent has SystemID 0, gives "Asm\rBolt". A null shape gives "".
        /// </summary>
        public static string GetShapePathName(object objShape)
        {
            ICAOCommon.SceneUtils sceneUtils = new ICAOCommon.SceneUtils();
            object parent = null;
            string str = "";
            string pathName = "";
            if (objShape == null)
                return pathName;
            str = Conversions.ToString(NewLateBinding.LateGet(objShape, null, "name", new object[0], null, null, null));
            parent = RuntimeHelpers.GetObjectValue(objShape);
            do
            {
                // GetShapeParent takes the current node by ref and its result replaces it, so each
                // pass climbs one level.
                parent = RuntimeHelpers.GetObjectValue(sceneUtils.GetShapeParent(ref parent));
                if (Operators.ConditionalCompareObjectNotEqual(NewLateBinding.LateGet(parent, null, "SystemID", new object[0], null, null, null), 0, false))
                    str = Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(NewLateBinding.LateGet(parent, null, "name", new object[0], null, null, null), "\r"), str));
            }
            while (Operators.ConditionalCompareObjectNotEqual(NewLateBinding.LateGet(parent, null, "SystemID", new object[0], null, null, null), 0, false));
            pathName = str;
            return pathName;
        }
        /// <summary>
        /// Maps a late-bound shape to its IZElement by reaching the application through
        /// instanceshape.Application, casting it to IZBaseApp and looking up the shape's tsid with
        /// GetElementById. Any failure returns null, including a tsid outside the int range.
        /// </summary>
        public static IZElement XFormTShapeToIZElement(object objTShape)
        {
            IZElement izElement = null;
            object app = null;
            try
            {
                IZBaseApp izBaseApp;
                IZSceneDoc izSceneDoc;
                long elementId;
                IZSceneDocUtility izSceneDocUtility;
                try
                {
                    // ZIronCADApp is tried first; the catch tries ZInovateApp only if this call
                    // throws. If the fallback throws too, the outer catch returns null.
                    app = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(objTShape, null, "instanceshape", new object[0], null, null, null), null, "Application", new object[0], null, null, null), null, "ZIronCADApp", new object[0], null, null, null));
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    if (app == null)
                        app = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(objTShape, null, "instanceshape", new object[0], null, null, null), null, "Application", new object[0], null, null, null), null, "ZInovateApp", new object[0], null, null, null));
                    ProjectData.ClearProjectError();
                }
                if (app == null)
                    return null;
                izBaseApp = (IZBaseApp)app;
                // The lookup uses the application's active document; the shape's own document is
                // not consulted.
                IZDoc izDoc = izBaseApp.ActiveDoc;
                izSceneDoc = (IZSceneDoc)izDoc;
                elementId = Conversions.ToLong(NewLateBinding.LateGet(objTShape, null, "tsid", new object[0], null, null, null));
                izSceneDocUtility = (IZSceneDocUtility)izSceneDoc;
                // The checked cast throws OverflowException for ids outside the int range, and the
                // outer catch turns that into null.
                izElement = izSceneDocUtility.GetElementById(checked((int)elementId));
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return izElement;
        }
        /// <summary>
        /// Straight-line distance between two 3D points; for example (0,0,0) and (3,4,0) give 5.
        /// </summary>
        public static double GetPointDistance(double dx1, double dy1, double dz1, double dx2, double dy2, double dz2)
        {
            double dx = dx1 - dx2;
            double dy = dy1 - dy2;
            double dz = dz1 - dz2;
            return Math.Sqrt(Math.Pow(dx, 2.0) + Math.Pow(dy, 2.0) + Math.Pow(dz, 2.0));
        }
        /// <summary>
        /// Builds a rotation that turns the Z axis onto the unit normal cVec1 × cVec2 and applies
        /// it to cVec1 only. It returns the difference in degrees between the XY-plane angles of
        /// the rotated cVec1 and the unrotated cVec2. Only X and Y of each vector reach the angle
        /// calculation.
        /// </summary>
        public static double GetVectorSignAngle(ICAOCommon.ICVector4d cVec1, ICAOCommon.ICVector4d cVec2)
        {
            ICAOCommon.ICVector4d normal = cVec1.Cross(ref cVec2);
            normal.Normalize();
            ICAOCommon.ICMatrix4d icMatrix4d = new ICAOCommon.ICMatrix4d();
            ICAOCommon.ICVector4d zAxis = new ICAOCommon.ICVector4d();
            ICAOCommon.ICVector4d origin = new ICAOCommon.ICVector4d();
            zAxis.SetPosition(0.0, 0.0, 1.0);
            origin.SetPosition(0.0, 0.0, 0.0);
            icMatrix4d.SetRotationFromPtAndVecToPtAndVec(ref origin, ref zAxis, ref origin, ref normal);
            // This reassigns the local parameter only; the caller's variable still holds its
            // original reference.
            cVec1 = icMatrix4d.MultiplyByVector(ref cVec1);
            double angle1 = Utils.GetAngleBetweenTwoPoints(origin, cVec1);
            double angle2 = Utils.GetAngleBetweenTwoPoints(origin, cVec2);
            return angle1 - angle2;
        }
        /// <summary>
        /// Returns the direction from cP0 to cP1 in the XY plane, in degrees from about -180 to
        /// 180, measured from +X toward +Y. For example (0,0) to (1,1) gives 45 and (0,0) to
        /// (-1,-1) gives -135. Coincident points give 90, and an exception such as a null point
        /// gives 0.
        /// </summary>
        public static double GetAngleBetweenTwoPoints(ICAOCommon.ICVector4d cP0, ICAOCommon.ICVector4d cP1)
        {
            double angle = 0;
            try
            {
                double degrees = Utils.Atn2(cP1.X - cP0.X, cP1.Y - cP0.Y);
                // Multiplies by 180/π to turn radians into degrees.
                degrees *= 57.29577951308232;
                if (degrees == 360.0)
                    degrees = 0.0;
                angle = degrees;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return angle;
        }
        /// <summary>
        /// Works like atan2 with the arguments in x, y order and returns radians from about -π to π
        /// in single precision. A zero Y is replaced by 1e-13 so the division stays finite.
        /// Examples: (1, 0) gives about 0, (-1, 0) gives π, and (0, 0) gives π/2 because
        /// Math.Sign(0) is 0.
        /// </summary>
        public static float Atn2(double x, double Y)
        {
            if (Y == 0.0)
                Y = 1.0E-13;
            return (float)((Math.Atan(Math.Abs(x) / Math.Abs(Y)) * Math.Sign(x) - 1.5707963267948966) * Math.Sign(-Y));
        }
        /// <summary>
        /// Returns a pure rotation matrix about the axis (RotX, RotY, RotZ) by RotAngle, as read by
        /// GetShapeRotation; the shape's translation is not part of the result.
        /// </summary>
        public static ICAOCommon.ICMatrix4d GetMatrixFromShape(object objShape)
        {
            ICAOCommon.ICVector4d icVector4d = new ICAOCommon.ICVector4d();
            double rotZ = default(double);
            double rotY = default(double);
            double rotX = default(double);
            double rotAngle = default(double);
            ICAOCommon.ICMatrix4d icMatrix4d = new ICAOCommon.ICMatrix4d();
            Utils.GetShapeRotation(RuntimeHelpers.GetObjectValue(objShape), ref rotX, ref rotY, ref rotZ, ref rotAngle);
            icVector4d.SetPosition(rotX, rotY, rotZ);
            icMatrix4d.SetRotationAboutArbitraryAxis(ref icVector4d, rotAngle, false);
            return icMatrix4d;
        }
        /// <summary>
        /// Reads the rotation axis and angle from the shape's first position component through
        /// late-bound Components(...).Item(1).Variable(...).Value chains and converts each value to
        /// double. All four ref arguments are overwritten. Nothing here catches errors, so a failed
        /// lookup reaches the caller.
        /// </summary>
        public static void GetShapeRotation(object shape, ref double RotX, ref double RotY, ref double RotZ, ref double RotAngle)
        {
            object position = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(NewLateBinding.LateGet(shape, null, "Components", new object[1]
      {
                EyeShapeComponentTypes.triPosition
      }, null, null, null), null, "Item", new object[1]
      {
                1
      }, null, null, null));
            RotX = Conversions.ToDouble(NewLateBinding.LateGet(NewLateBinding.LateGet(position, null, "Variable", new object[1]
      {
                EyePositionAndAnchorComponentVariables.triRotX
      }, null, null, null), null, "Value", new object[0], null, null, null));
            RotY = Conversions.ToDouble(NewLateBinding.LateGet(NewLateBinding.LateGet(position, null, "Variable", new object[1]
      {
                EyePositionAndAnchorComponentVariables.triRotY
      }, null, null, null), null, "Value", new object[0], null, null, null));
            RotZ = Conversions.ToDouble(NewLateBinding.LateGet(NewLateBinding.LateGet(position, null, "Variable", new object[1]
      {
                EyePositionAndAnchorComponentVariables.triRotZ
      }, null, null, null), null, "Value", new object[0], null, null, null));
            RotAngle = Conversions.ToDouble(NewLateBinding.LateGet(NewLateBinding.LateGet(position, null, "Variable", new object[1]
      {
                EyePositionAndAnchorComponentVariables.triRotAngle
      }, null, null, null), null, "Value", new object[0], null, null, null));
        }
        /// <summary>
        /// Returns the centre of the circle through three points by intersecting the perpendicular
        /// bisectors of chords p1p2 and p2p3. It uses only X and Y and sets Z to 0. It returns null
        /// when either chord is vertical after reordering, or when both slopes are zero. Example:
        /// (0,0), (1,1), (2,0) give m1 = 1, m2 = -1, X = (0 - 1 - 3)/(-4) = 1 and Y = -(1 - 0.5)/1
        /// + 0.5 = 0, so the centre is (1, 0).
        /// </summary>
        public static ICAOCommon.ICVector4d GetCenter(ICAOCommon.ICVector4d p1, ICAOCommon.ICVector4d p2, ICAOCommon.ICVector4d p3)
        {
            bool valid = true;
            // Reorders the points to avoid an axis-aligned first chord. The swaps change only this
            // method's local references, since the parameters are not ref.
            if (p1.X == p2.X | p1.Y == p2.Y)
                Utils.swapPoint(ref p2, ref p3);
            if (p2.X == p3.X)
                Utils.swapPoint(ref p1, ref p2);
            double m1 = 0.0;
            if (p1.X != p2.X)
                m1 = (p2.Y - p1.Y) / (p2.X - p1.X);
            else
                valid = false;
            double m2 = 0.0;
            if (p2.X != p3.X)
                m2 = (p3.Y - p2.Y) / (p3.X - p2.X);
            else
                valid = false;
            if (m1 == 0.0 & m2 == 0.0)
                valid = false;
            if (valid)
            {
                double X = (m1 * m2 * (p1.Y - p3.Y) + m2 * (p1.X + p2.X) - m1 * (p2.X + p3.X)) / (2.0 * (m2 - m1));
                double Y;
                // Uses the bisector of p1p2 unless m1 rounds to zero at six decimals, where
                // dividing by m1 would not be finite; then the bisector of p2p3 is used.
                if (Math.Round(m1, 6) != 0.0)
                    Y = -(X - (p1.X + p2.X) / 2.0) / m1 + (p1.Y + p2.Y) / 2.0;
                else
                    Y = -(X - (p2.X + p3.X) / 2.0) / m2 + (p2.Y + p3.Y) / 2.0;
                ICAOCommon.ICVector4d icVector4d = new ICAOCommon.ICVector4d();
                icVector4d.SetPosition(X, Y, 0.0);
                return icVector4d;
            }
            else
                return null;
        }
        /// <summary>
        /// Swaps the two references, but p2 ends up holding a fresh copy of the old p1 rather than
        /// that object itself, while p1 holds the original p2 object.
        /// </summary>
        public static void swapPoint(ref ICAOCommon.ICVector4d p1, ref ICAOCommon.ICVector4d p2)
        {
            ICAOCommon.ICVector4d temp = new ICAOCommon.ICVector4d();
            temp.Copy(ref p1);
            p1 = p2;
            p2 = temp;
        }
        /// <summary>
        /// Takes the Z component of (p1 - p2) × (p3 - p2); zero or above counts as clockwise, so
        /// collinear points return true. Example: p1 = (1,0), p2 = (0,0), p3 = (0,1) gives 1·1 -
        /// 0·0 = 1, which is true.
        /// </summary>
        public static bool ArePointsClockwise(ICAOCommon.ICVector4d cVec1, ICAOCommon.ICVector4d cVec2, ICAOCommon.ICVector4d cVec3)
        {
            bool clockwise = false;
            double dx1 = cVec1.X - cVec2.X;
            double dy1;
            double dx3 = cVec3.X - cVec2.X;
            dy1 = cVec1.Y - cVec2.Y;
            double dy3 = cVec3.Y - cVec2.Y;
            if (dx1 * dy3 - dy1 * dx3 >= 0.0)
                clockwise = true;
            return clockwise;
        }
        /// <summary>
        /// Copies 16 values row by row, with mtx[4r + c] going to row r, column c. Entries 12 to 14
        /// in the bottom row are converted from inches to centimetres; the rest are copied
        /// unchanged. An array with fewer than 16 elements throws IndexOutOfRangeException.
        /// </summary>
        public static ICAOCommon.ICMatrix4d GetMatrix4dFromArray(double[] mtx, object objPage)
        {
            double[,] matrix = new double[4, 4];
            ICAOCommon.UnitUtils unitUtils = new ICAOCommon.UnitUtils();
            ICAOCommon.ICMatrix4d icMatrix4d = new ICAOCommon.ICMatrix4d();
            unitUtils.Page = RuntimeHelpers.GetObjectValue(objPage);
            matrix[0, 0] = mtx[0];
            matrix[0, 1] = mtx[1];
            matrix[0, 2] = mtx[2];
            matrix[0, 3] = mtx[3];
            matrix[1, 0] = mtx[4];
            matrix[1, 1] = mtx[5];
            matrix[1, 2] = mtx[6];
            matrix[1, 3] = mtx[7];
            matrix[2, 0] = mtx[8];
            matrix[2, 1] = mtx[9];
            matrix[2, 2] = mtx[10];
            matrix[2, 3] = mtx[11];
            matrix[3, 0] = unitUtils.ConvertUnits(null, mtx[12], ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icCentimeter);
            matrix[3, 1] = unitUtils.ConvertUnits(null, mtx[13], ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icCentimeter);
            matrix[3, 2] = unitUtils.ConvertUnits(null, mtx[14], ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icCentimeter);
            matrix[3, 3] = mtx[15];
            icMatrix4d.SetMatrix(ref matrix);
            return icMatrix4d;
        }
    }
}
