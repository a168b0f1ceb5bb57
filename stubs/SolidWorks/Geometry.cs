// Stand-in for the SolidWorks API (the CAD host), written for this project.
// Geometry of the in-memory part: faces (planar rectangles or cylinders), edges (straight
// lines; a cylinder's two rim circles), vertices, curves, surfaces, and temporary box bodies
// (Modeler.CreateBodyFromBox).
using System;
using System.Collections.Generic;
using System.Linq;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    public interface IFace2
    {
        object Normal { get; }
    }

    // A face. Planar: a rectangle with centre C, in-plane half-axes U and V and outward normal N.
    // Cylindrical: axis through C along N, radius R, from C to C + N * Height.
    public class Face2 : Entity, IFace2
    {
        internal Feature OwnerFeature;
        internal string Key = "";                 // stable name inside its feature ("+X", "F1", ...)
        internal bool Planar = true;
        internal double[] C = { 0, 0, 0 }, U = { 1, 0, 0 }, V = { 0, 1, 0 }, N = { 0, 0, 1 };
        internal double HalfU, HalfV;
        internal double Radius, Height;
        internal List<Edge> Edges = new List<Edge>();

        public override int GetType() { return (int)swSelectType_e.swSelFACES; }

        public Surface GetSurface() { return new Surface { Face = this }; }

        public Feature GetFeature() { return OwnerFeature; }

        public object GetBox()
        {
            var pts = Corners();
            return new[] { pts.Min(p => p[0]), pts.Min(p => p[1]), pts.Min(p => p[2]), pts.Max(p => p[0]), pts.Max(p => p[1]), pts.Max(p => p[2]) };
        }

        internal List<double[]> Corners()
        {
            var list = new List<double[]>();
            if (Planar)
            {
                foreach (var su in new[] { -1.0, 1.0 })
                    foreach (var sv in new[] { -1.0, 1.0 })
                        list.Add(Num.Add(C, Num.Add(Num.Mul(U, su * HalfU), Num.Mul(V, sv * HalfV))));
            }
            else
            {
                // box of the cylinder: both end circles
                var n = Num.Unit(N);
                var a = Math.Abs(n[0]) < 0.9 ? new[] { 1.0, 0, 0 } : new[] { 0, 1.0, 0 };
                var e1 = Num.Unit(Num.Cross(n, a)); var e2 = Num.Cross(n, e1);
                foreach (var h in new[] { 0.0, Height })
                    for (int k = 0; k < 16; k++)
                    {
                        double t = k * Math.PI / 8;
                        list.Add(Num.Add(Num.Add(C, Num.Mul(n, h)), Num.Add(Num.Mul(e1, Radius * Math.Cos(t)), Num.Mul(e2, Radius * Math.Sin(t)))));
                    }
            }
            return list;
        }

        // Nearest point of the face to (X, Y, Z).
        public object GetClosestPointOn(double X, double Y, double Z)
        {
            var p = new[] { X, Y, Z };
            if (Planar)
            {
                var d = Num.Sub(p, C);
                double u = Math.Max(-HalfU, Math.Min(HalfU, Num.Dot(d, U)));
                double v = Math.Max(-HalfV, Math.Min(HalfV, Num.Dot(d, V)));
                var q = Num.Add(C, Num.Add(Num.Mul(U, u), Num.Mul(V, v)));
                return new[] { q[0], q[1], q[2] };
            }
            var n = Num.Unit(N);
            var w = Num.Sub(p, C);
            double h = Math.Max(0, Math.Min(Height, Num.Dot(w, n)));
            var axisPt = Num.Add(C, Num.Mul(n, h));
            var radial = Num.Sub(p, axisPt);
            radial = Num.Sub(radial, Num.Mul(n, Num.Dot(radial, n)));
            if (Num.Len(radial) < 1e-12) radial = Math.Abs(n[0]) < 0.9 ? Num.Unit(Num.Cross(n, new[] { 1.0, 0, 0 })) : Num.Unit(Num.Cross(n, new[] { 0, 1.0, 0 }));
            var r = Num.Add(axisPt, Num.Mul(Num.Unit(radial), Radius));
            return new[] { r[0], r[1], r[2] };
        }

        public object GetEdges()
        {
            return CurrentEdges().Count == 0 ? null : Edges.Cast<object>().ToArray();
        }

        // The edges; a cylinder's are its two rim circles (at C and at C + N * Height).
        internal List<Edge> CurrentEdges()
        {
            if (Planar) return Edges;
            var n = Num.Unit(N);
            var e1 = Num.Unit(Num.Cross(n, Math.Abs(n[0]) < 0.9 ? new[] { 1.0, 0, 0 } : new[] { 0, 1.0, 0 }));
            for (int k = 0; k < 2; k++)
            {
                if (Edges.Count <= k) Edges.Add(new Edge { Doc = Doc, F1 = this, Key = (OwnerFeature == null ? "" : OwnerFeature.FeatName + ":") + Key + ":rim" + (k + 1) });
                var c = Num.Add(C, Num.Mul(n, k * Height));
                Edges[k].Arc = Curve.Circle(c, n, Radius);
                Edges[k].S = Edges[k].E = Num.Add(c, Num.Mul(e1, Radius));
            }
            return Edges;
        }

        // The point where the line from Point along Direction meets the face's plane (planar
        // faces only); Nothing when it misses the face.
        public MathPoint GetProjectedPointOn(MathPoint Point, MathVector Direction)
        {
            if (!Planar || Point == null || Direction == null) return null;
            var dir = Num.Unit(Direction.V);
            double den = Num.Dot(dir, N);
            if (Math.Abs(den) < 1e-12) return null;
            double t = Num.Dot(Num.Sub(C, Point.P), N) / den;
            var q = Num.Add(Point.P, Num.Mul(dir, t));
            var d = Num.Sub(q, C);
            if (Math.Abs(Num.Dot(d, U)) > HalfU + 1e-9 || Math.Abs(Num.Dot(d, V)) > HalfV + 1e-9) return null;
            return new MathPoint(q);
        }

        public bool IsSame(object Face) { return ReferenceEquals(this, Face); }

        // Outward unit normal of a planar face; (0, 0, 0) for a curved face.
        public object Normal
        {
            get { return Planar ? Num.Copy3(N) : new double[] { 0, 0, 0 }; }
        }

        internal double[] Centre()
        {
            return Planar ? Num.Copy3(C) : Num.Add(C, Num.Mul(Num.Unit(N), Height / 2));
        }

        internal override string Describe()
        {
            return "Face " + (OwnerFeature == null ? "" : OwnerFeature.FeatName) + " " + Key + (Planar ? "" : " (cylinder)");
        }

        public override string ToString() { return Describe(); }
    }

    public class Edge : Entity
    {
        internal double[] S = { 0, 0, 0 }, E = { 0, 0, 0 };
        internal Face2 F1, F2;
        internal string Key = "";
        internal Curve Arc;                           // a circle (from S round to E = S); Nothing: a line

        public override int GetType() { return (int)swSelectType_e.swSelEDGES; }

        internal bool Highlighted;

        // Mode 1 with Flag True shows the edge highlighted (in the window's list); else removes it.
        public object Display(int Mode, double R, double G, double B, bool Flag)
        {
            Highlighted = Mode != 0 && Flag;
            if (Doc != null) Doc.NotifyChanged();
            return null;
        }

        public Curve GetCurve() { return Arc ?? Curve.Line(S, E); }

        // Start (0-2), end (3-5), start and end parameters (6-7), then curve type (3001 line,
        // 3002 circle) and two unused.
        public object GetCurveParams2()
        {
            if (Arc != null) return new[] { S[0], S[1], S[2], E[0], E[1], E[2], 0.0, 2 * Math.PI, 3002.0, 0.0, 0.0 };
            return new[] { S[0], S[1], S[2], E[0], E[1], E[2], 0.0, Num.Len(Num.Sub(E, S)), 3001.0, 0.0, 0.0 };
        }

        public object GetTwoAdjacentFaces2()
        {
            return new object[] { F1, F2 };
        }

        // True when the edge runs counter-clockwise round the face seen from outside (the face lies
        // on the left of the edge's direction).
        public bool IEdgeInFaceSense2(Face2 Facedisp)
        {
            if (Facedisp == null) return false;
            var d = Num.Sub(E, S);
            var left = Num.Cross(Facedisp.Planar ? Facedisp.N : new double[] { 0, 0, 1 }, d);
            var mid = Num.Mul(Num.Add(S, E), 0.5);
            return Num.Dot(left, Num.Sub(Facedisp.Centre(), mid)) > 0;
        }

        internal override string Describe() { return "Edge " + Key; }
        public override string ToString() { return Describe(); }
    }

    public class Vertex : Entity
    {
        internal double[] P = { 0, 0, 0 };
        public override int GetType() { return (int)swSelectType_e.swSelVERTICES; }
    }

    public class Curve
    {
        internal bool IsLineCurve;
        internal double[] Root = { 0, 0, 0 }, Dir = { 1, 0, 0 }, Axis = { 0, 0, 1 };
        internal double Radius;

        internal static Curve Line(double[] s, double[] e)
        {
            return new Curve { IsLineCurve = true, Root = Num.Copy3(s), Dir = Num.Unit(Num.Sub(e, s)) };
        }

        internal static Curve Circle(double[] c, double[] axis, double r)
        {
            return new Curve { IsLineCurve = false, Root = Num.Copy3(c), Axis = Num.Unit(axis), Radius = r };
        }

        // Lines are parameterised by arc length, so the length is the parameter difference.
        public double GetLength(double StartParam, double EndParam)
        {
            if (IsLineCurve) return Math.Abs(EndParam - StartParam);
            return Math.Abs(EndParam - StartParam) * Radius;
        }

        public bool IsLine() { return IsLineCurve; }

        // Root point (0-2) and unit direction (3-5).
        public object LineParams
        {
            get { return IsLineCurve ? new[] { Root[0], Root[1], Root[2], Dir[0], Dir[1], Dir[2] } : null; }
        }
    }

    public class Surface
    {
        internal Face2 Face;

        public bool IsPlane() { return Face != null && Face.Planar; }

        // Normal (0-2) and a point on the plane (3-5); Nothing for a curved surface.
        public object PlaneParams
        {
            get
            {
                if (!IsPlane()) return null;
                return new[] { Face.N[0], Face.N[1], Face.N[2], Face.C[0], Face.C[1], Face.C[2] };
            }
        }
    }

    public class Modeler
    {
        // BoxDimArray: centre of the base face (0-2), the box's axis from the base (3-5),
        // width, length, height (6-8). Width runs along the frame's first in-plane axis.
        public Body2 CreateBodyFromBox(object BoxDimArray)
        {
            var a = Num.ToDoubles(BoxDimArray, 9);
            var axis = Num.Unit(new[] { a[3], a[4], a[5] });
            if (Num.Len(axis) < 0.5) axis = new[] { 0.0, 0, 1 };
            double[] xRef = Math.Abs(axis[0]) < 0.9 ? new[] { 1.0, 0, 0 } : new[] { 0.0, 1, 0 };
            var y = Num.Unit(Num.Cross(axis, xRef));
            var x = Num.Cross(y, axis);
            return new Body2
            {
                Origin = new[] { a[0], a[1], a[2] },
                X = x, Y = y, Z = axis,
                Width = a[6], Length = a[7], Height = a[8],
                Temporary = true
            };
        }
    }

    // A temporary body: a box with its base centre at Origin, in the frame X, Y, Z.
    public class Body2
    {
        internal double[] Origin = { 0, 0, 0 }, X = { 1, 0, 0 }, Y = { 0, 1, 0 }, Z = { 0, 0, 1 };
        internal double Width, Length, Height;
        internal bool Temporary = true;
        internal ModelDoc2 ShownIn;
        internal int Color;
        internal bool Hidden;
        internal bool VisibleFlag = true;
        internal double[] Materials = { 0.79, 0.82, 0.93, 1, 1, 0.3, 0.3, 0, 0 };

        public bool ApplyTransform(MathTransform Xform)
        {
            if (Xform == null) return false;
            Origin = Xform.ApplyPoint(Origin);
            X = Xform.ApplyVector(X); Y = Xform.ApplyVector(Y); Z = Xform.ApplyVector(Z);
            double s = Num.Len(X);
            if (s > 1e-12) { Width *= s; Length *= s; Height *= s; X = Num.Unit(X); Y = Num.Unit(Y); Z = Num.Unit(Z); }
            if (ShownIn != null) ShownIn.NotifyChanged();
            return true;
        }

        public Body2 Copy()
        {
            var b = (Body2)MemberwiseClone();
            b.ShownIn = null;
            b.Materials = (double[])Materials.Clone();
            return b;
        }

        public int Display2(object Part, int Color, int Opt)
        {
            var doc = Part as ModelDoc2;
            if (doc == null) return 1;
            this.Color = Color;
            Hidden = false;
            ShownIn = doc;
            if (!doc.TempBodies.Contains(this)) doc.TempBodies.Add(this);
            doc.NotifyChanged();
            return 0;
        }

        public int Hide(object Part)
        {
            var doc = (Part as ModelDoc2) ?? ShownIn;
            if (doc != null) { doc.TempBodies.Remove(this); doc.NotifyChanged(); }
            ShownIn = null;
            return 0;
        }

        public void HideBody(bool HideIt)
        {
            Hidden = HideIt;
            if (ShownIn != null) ShownIn.NotifyChanged();
        }

        public bool IsTemporaryBody() { return Temporary; }

        public object MaterialPropertyValues2
        {
            get { return (double[])Materials.Clone(); }
            set { var a = Num.ToDoubles(value, 9); Materials = a; }
        }

        public bool Visible
        {
            get { return VisibleFlag && !Hidden; }
            set { VisibleFlag = value; }
        }

        // Axis-aligned bounds of the box in model space (xmin, ymin, zmin, xmax, ymax, zmax).
        internal double[] Bounds()
        {
            var pts = new List<double[]>();
            foreach (var sx in new[] { -0.5, 0.5 })
                foreach (var sy in new[] { -0.5, 0.5 })
                    foreach (var sz in new[] { 0.0, 1.0 })
                        pts.Add(Num.Add(Origin, Num.Add(Num.Mul(X, sx * Width), Num.Add(Num.Mul(Y, sy * Length), Num.Mul(Z, sz * Height)))));
            return new[] { pts.Min(p => p[0]), pts.Min(p => p[1]), pts.Min(p => p[2]), pts.Max(p => p[0]), pts.Max(p => p[1]), pts.Max(p => p[2]) };
        }

        public override string ToString()
        {
            var b = Bounds();
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "Body box ({0:0.####},{1:0.####},{2:0.####})-({3:0.####},{4:0.####},{5:0.####})", b[0], b[1], b[2], b[3], b[4], b[5]);
        }
    }
}
