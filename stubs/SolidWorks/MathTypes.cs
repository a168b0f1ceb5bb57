// Stand-in for the SolidWorks API (the CAD host), written for this project.
// MathUtility, MathPoint, MathVector, MathTransform: real vector arithmetic on double arrays.
// A transform's ArrayData has the API's 16 elements: 0-8 a 3x3 rotation whose rows are the
// images of the X, Y and Z axes, 9-11 the translation, 12 the scale, 13-15 unused.
// A point maps as p' = scale * (p . R) + T; a vector as v' = scale * (v . R).
using System;
using System.Collections;

namespace SolidWorks.Interop.sldworks
{
    internal static class Num
    {
        // Any array-like value (Double(), Object(), a single number) as doubles.
        public static double[] ToDoubles(object value, int minLength = 0)
        {
            var list = new System.Collections.Generic.List<double>();
            if (value is double[] d) list.AddRange(d);
            else if (value is IEnumerable e && !(value is string))
            {
                foreach (var o in e) list.Add(o == null ? 0.0 : Convert.ToDouble(o, System.Globalization.CultureInfo.InvariantCulture));
            }
            else if (value != null) list.Add(Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture));
            while (list.Count < minLength) list.Add(0.0);
            return list.ToArray();
        }

        public static double[] Sub(double[] a, double[] b) { return new[] { a[0] - b[0], a[1] - b[1], a[2] - b[2] }; }
        public static double[] Add(double[] a, double[] b) { return new[] { a[0] + b[0], a[1] + b[1], a[2] + b[2] }; }
        public static double[] Mul(double[] a, double s) { return new[] { a[0] * s, a[1] * s, a[2] * s }; }
        public static double Dot(double[] a, double[] b) { return a[0] * b[0] + a[1] * b[1] + a[2] * b[2]; }
        public static double[] Cross(double[] a, double[] b)
        {
            return new[] { a[1] * b[2] - a[2] * b[1], a[2] * b[0] - a[0] * b[2], a[0] * b[1] - a[1] * b[0] };
        }
        public static double Len(double[] a) { return Math.Sqrt(Dot(a, a)); }
        public static double[] Unit(double[] a)
        {
            double l = Len(a);
            return l < 1e-300 ? new[] { 0.0, 0.0, 0.0 } : Mul(a, 1.0 / l);
        }
        public static double[] Copy3(double[] a) { return new[] { a[0], a[1], a[2] }; }
    }

    public class MathUtility
    {
        public MathPoint CreatePoint(object ArrayDataIn) { return new MathPoint(Num.ToDoubles(ArrayDataIn, 3)); }
        public MathVector CreateVector(object ArrayDataIn) { return new MathVector(Num.ToDoubles(ArrayDataIn, 3)); }
        public MathTransform CreateTransform(object ArrayDataIn)
        {
            var a = Num.ToDoubles(ArrayDataIn, 16);
            return new MathTransform(a);
        }
    }

    public class MathPoint
    {
        internal double[] P = new double[3];
        public MathPoint() { }
        internal MathPoint(double[] p) { P = new[] { p[0], p[1], p[2] }; }
        internal MathPoint(double x, double y, double z) { P = new[] { x, y, z }; }

        public object ArrayData
        {
            get { return Num.Copy3(P); }
            set { var a = Num.ToDoubles(value, 3); P = new[] { a[0], a[1], a[2] }; }
        }

        public MathPoint AddVector(MathVector VectorObjIn) { return new MathPoint(Num.Add(P, VectorObjIn.V)); }
        public MathPoint MultiplyTransform(MathTransform TransformObjIn) { return new MathPoint(TransformObjIn.ApplyPoint(P)); }
        public MathVector Subtract(MathPoint PointObjIn) { return new MathVector(Num.Sub(P, PointObjIn.P)); }
        /// <summary>
        /// ToString prints the three coordinates here, whereas the real COM object's ToString gives
        /// only its type name.
        /// </summary>
        public override string ToString() { return string.Format(System.Globalization.CultureInfo.InvariantCulture, "({0}, {1}, {2})", P[0], P[1], P[2]); }
    }

    public class MathVector
    {
        internal double[] V = new double[3];
        public MathVector() { }
        internal MathVector(double[] v) { V = new[] { v[0], v[1], v[2] }; }
        internal MathVector(double x, double y, double z) { V = new[] { x, y, z }; }

        public object ArrayData
        {
            get { return Num.Copy3(V); }
            set { var a = Num.ToDoubles(value, 3); V = new[] { a[0], a[1], a[2] }; }
        }

        public MathPoint ConvertToPoint() { return new MathPoint(V); }
        public MathVector Cross(MathVector VectorIn) { return new MathVector(Num.Cross(V, VectorIn.V)); }
        public double Dot(MathVector VectorIn) { return Num.Dot(V, VectorIn.V); }
        public double GetLength() { return Num.Len(V); }
        public MathVector IScale(double ScaleFactor) { return Scale(ScaleFactor); }
        public MathVector Scale(double ScaleFactor) { return new MathVector(Num.Mul(V, ScaleFactor)); }
        public MathVector MultiplyTransform(MathTransform TransformObjIn) { return new MathVector(TransformObjIn.ApplyVector(V)); }
        public MathVector Normalise() { return new MathVector(Num.Unit(V)); }
        public MathVector Subtract(MathVector VectorIn) { return new MathVector(Num.Sub(V, VectorIn.V)); }
        public override string ToString() { return string.Format(System.Globalization.CultureInfo.InvariantCulture, "<{0}, {1}, {2}>", V[0], V[1], V[2]); }
    }

    public class MathTransform
    {
        internal double[] A = Identity();

        public MathTransform() { }
        internal MathTransform(double[] a)
        {
            A = new double[16];
            Array.Copy(a, A, Math.Min(16, a.Length));
            if (A[12] == 0) A[12] = 1.0;
        }

        internal static double[] Identity()
        {
            var a = new double[16];
            a[0] = a[4] = a[8] = 1.0;
            a[12] = 1.0;
            return a;
        }

        // A frame whose axes (in model space) are x, y, z and whose origin is o: maps frame
        // coordinates to model coordinates.
        internal static MathTransform FromFrame(double[] o, double[] x, double[] y, double[] z)
        {
            var a = new double[16];
            a[0] = x[0]; a[1] = x[1]; a[2] = x[2];
            a[3] = y[0]; a[4] = y[1]; a[5] = y[2];
            a[6] = z[0]; a[7] = z[1]; a[8] = z[2];
            a[9] = o[0]; a[10] = o[1]; a[11] = o[2];
            a[12] = 1.0;
            return new MathTransform(a);
        }

        public object ArrayData
        {
            get { return (double[])A.Clone(); }
            set { var a = Num.ToDoubles(value, 16); A = new double[16]; Array.Copy(a, A, 16); if (A[12] == 0) A[12] = 1.0; }
        }

        internal double[] ApplyVector(double[] v)
        {
            double s = A[12];
            return new[]
            {
                s * (v[0] * A[0] + v[1] * A[3] + v[2] * A[6]),
                s * (v[0] * A[1] + v[1] * A[4] + v[2] * A[7]),
                s * (v[0] * A[2] + v[1] * A[5] + v[2] * A[8])
            };
        }

        internal double[] ApplyPoint(double[] p)
        {
            var r = ApplyVector(p);
            return new[] { r[0] + A[9], r[1] + A[10], r[2] + A[11] };
        }

        public MathTransform Inverse()
        {
            double s = A[12] == 0 ? 1.0 : A[12];
            var b = new double[16];
            // transpose of the rotation
            b[0] = A[0]; b[1] = A[3]; b[2] = A[6];
            b[3] = A[1]; b[4] = A[4]; b[5] = A[7];
            b[6] = A[2]; b[7] = A[5]; b[8] = A[8];
            b[12] = 1.0 / s;
            // T' = -(T . R^T) / s
            double[] t = { A[9], A[10], A[11] };
            b[9] = -(t[0] * b[0] + t[1] * b[3] + t[2] * b[6]) / s;
            b[10] = -(t[0] * b[1] + t[1] * b[4] + t[2] * b[7]) / s;
            b[11] = -(t[0] * b[2] + t[1] * b[5] + t[2] * b[8]) / s;
            return new MathTransform(b);
        }

        public MathTransform IInverse() { return Inverse(); }
    }
}
