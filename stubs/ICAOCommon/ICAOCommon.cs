// Stand-in for the IronCAD add-on library ICAOCommon: only the vector, matrix, scene and unit
// helpers that BelmeTia's Utils.cs and the exporter call.
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace ICAOCommon
{
    public class ICVector4d
    {
        public double X, Y, Z;

        public void SetPosition(double x, double y, double z) { X = x; Y = y; Z = z; }

        public void Copy(ref ICVector4d v) { X = v.X; Y = v.Y; Z = v.Z; }

        /// <summary>this × v, as a new vector.</summary>
        public ICVector4d Cross(ref ICVector4d v)
        {
            var r = new ICVector4d();
            r.SetPosition(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);
            return r;
        }

        /// <summary>Scales to unit length in place; a zero vector stays zero.</summary>
        public void Normalize()
        {
            double l = Math.Sqrt(X * X + Y * Y + Z * Z);
            if (l > 0) { X /= l; Y /= l; Z /= l; }
        }
    }

    /// <summary>Row-vector convention: a point p maps to p·M; row 3 holds the translation.</summary>
    public class ICMatrix4d
    {
        private double[,] m = new double[4, 4];

        public ICMatrix4d() { for (int i = 0; i < 4; i++) m[i, i] = 1.0; }

        public void SetMatrix(ref double[,] mat)
        {
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++) m[i, j] = mat[i, j];
        }

        /// <summary>Rotation by angle (right-hand rule) about axis through the origin; bDegrees
        /// tells whether angle is in degrees (false = radians).</summary>
        public void SetRotationAboutArbitraryAxis(ref ICVector4d axis, double angle, bool bDegrees)
        {
            var u = new ICVector4d();
            u.Copy(ref axis);
            u.Normalize();
            SetRotation(u, bDegrees ? angle * Math.PI / 180.0 : angle);
        }

        /// <summary>Rigid transform turning direction fromVec onto toVec (shortest rotation) and
        /// moving fromPt onto toPt.</summary>
        public void SetRotationFromPtAndVecToPtAndVec(ref ICVector4d fromPt, ref ICVector4d fromVec, ref ICVector4d toPt, ref ICVector4d toVec)
        {
            var a = new ICVector4d(); a.Copy(ref fromVec); a.Normalize();
            var b = new ICVector4d(); b.Copy(ref toVec); b.Normalize();
            ICVector4d axis = a.Cross(ref b);
            double s = Math.Sqrt(axis.X * axis.X + axis.Y * axis.Y + axis.Z * axis.Z);
            double c = a.X * b.X + a.Y * b.Y + a.Z * b.Z;
            if (s < 1e-12 && c < 0)
            {
                // Opposite directions: half turn about any axis perpendicular to a.
                var t = new ICVector4d();
                if (Math.Abs(a.X) < 0.9) t.SetPosition(1, 0, 0); else t.SetPosition(0, 1, 0);
                axis = a.Cross(ref t);
            }
            axis.Normalize();
            SetRotation(axis, Math.Atan2(s, c));
            ICVector4d r = MultiplyByVector(ref fromPt);
            m[3, 0] = toPt.X - r.X; m[3, 1] = toPt.Y - r.Y; m[3, 2] = toPt.Z - r.Z;
        }

        /// <summary>v·M using the rotation part only.</summary>
        public ICVector4d MultiplyByVector(ref ICVector4d v)
        {
            var r = new ICVector4d();
            r.SetPosition(v.X * m[0, 0] + v.Y * m[1, 0] + v.Z * m[2, 0],
                          v.X * m[0, 1] + v.Y * m[1, 1] + v.Z * m[2, 1],
                          v.X * m[0, 2] + v.Y * m[1, 2] + v.Z * m[2, 2]);
            return r;
        }

        /// <summary>p·M: rotation plus translation.</summary>
        public ICVector4d MultiplyByPoint(ref ICVector4d p)
        {
            ICVector4d r = MultiplyByVector(ref p);
            r.SetPosition(r.X + m[3, 0], r.Y + m[3, 1], r.Z + m[3, 2]);
            return r;
        }

        // Resets to a pure rotation about unit axis u by angle radians (transposed Rodrigues form).
        private void SetRotation(ICVector4d u, double angle)
        {
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            double x = u.X, y = u.Y, z = u.Z;
            m = new double[4, 4]
            {
                { c + x * x * t,     x * y * t + z * s, x * z * t - y * s, 0 },
                { x * y * t - z * s, c + y * y * t,     y * z * t + x * s, 0 },
                { x * z * t + y * s, y * z * t - x * s, c + z * z * t,     0 },
                { 0, 0, 0, 1 }
            };
        }
    }

    public class SceneUtils
    {
        /// <summary>The shape's "Parent" property, read through late binding.</summary>
        public object GetShapeParent(ref object shape)
        {
            return NewLateBinding.LateGet(shape, null, "Parent", new object[0], null, null, null);
        }
    }

    public class UnitUtils
    {
        public enum ICUnit { icInch, icCentimeter }

        public object Page { get; set; }

        /// <summary>Converts value between units (1 inch = 2.54 cm).</summary>
        public double ConvertUnits(object doc, double value, ICUnit from, ICUnit to)
        {
            return value * Cm(from) / Cm(to);
        }

        private static double Cm(ICUnit u) { return u == ICUnit.icInch ? 2.54 : 1.0; }
    }
}
