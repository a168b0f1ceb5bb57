// Stand-in for the SolidWorks API (the CAD host), written for this project.
// Rebuilding the part: the block body is the axis-aligned box spanned by the boss extrusions
// (each: its sketch's bounding rectangle swept along the sketch normal by D1, and back by D2 when
// two-sided). The first extrusion owns the box's six planar faces ("+X", "-X", "+Y", "-Y",
// "+Z", "-Z", in that order in GetFaces), its twelve edges and eight vertices; these objects
// stay the same across rebuilds, only their geometry changes. Cuts made by FeatureCut get a
// planar face per sketch line, a cylinder per circle and, when blind, a floor face; chamfers a
// bevel face per edge. Features read from XML with their own faces keep those faces.
// Also: finding entities by name or by point for SelectByID2, and ray hits.
using System;
using System.Collections.Generic;
using System.Linq;

namespace SolidWorks.Interop.sldworks
{
    public partial class ModelDoc2
    {
        internal Dictionary<string, Vertex> BoxVertices = new Dictionary<string, Vertex>();
        internal Dictionary<string, Edge> BoxEdges = new Dictionary<string, Edge>();

        internal object Resolve(string name, string type, double x, double y, double z)
        {
            var p = new[] { x, y, z };
            switch (type)
            {
                case "SKETCHPOINT":
                case "EXTSKETCHPOINT":
                    return FindSketchEntity(name, s => s.Points.Cast<object>(), o => ((SketchPoint)o).PName);
                case "SKETCHSEGMENT":
                case "EXTSKETCHSEGMENT":
                    return FindSketchEntity(name, s => s.Segments.Cast<object>(), o => ((SketchSegment)o).SName);
                case "DIMENSION":
                    {
                        var d = Parameter(name);
                        return d == null ? null : d.Display;
                    }
                case "FACE":
                    if (name.Length > 0) return null;
                    return AllFaces().FirstOrDefault(f => Num.Len(Num.Sub(Num.ToDoubles(f.GetClosestPointOn(x, y, z)), p)) < 1e-6);
                case "EDGE":
                    if (name.Length > 0) return null;
                    return AllEdges().FirstOrDefault(e => Geometry3.PointSegmentDistance(p, e.S, e.E) < 1e-6);
                case "VERTEX":
                    if (name.Length > 0) return null;
                    EnsureBuilt();
                    // Only the eight corners of the block box can be found here, since cuts and
                    // chamfers add no vertices, whereas SolidWorks selects whichever vertex of the
                    // body lies at the point.
                    return BoxVertices.Values.FirstOrDefault(v => Num.Len(Num.Sub(v.P, p)) < 1e-6);
                default:
                    return FindFeature(name);
            }
        }

        private object FindSketchEntity(string name, Func<Sketch, IEnumerable<object>> items, Func<object, string> nameOf)
        {
            var parts = name.Split('@');
            IEnumerable<Sketch> sketches;
            if (parts.Length >= 2) sketches = new[] { FindFeature(parts[1]) as Sketch }.Where(s => s != null);
            else
            {
                var list = new List<Sketch>();
                if (ActiveSketch != null) list.Add(ActiveSketch);
                list.AddRange(Features.OfType<Sketch>().Reverse());
                sketches = list;
            }
            foreach (var s in sketches)
            {
                var o = items(s).FirstOrDefault(i => string.Equals(nameOf(i), parts[0], StringComparison.OrdinalIgnoreCase));
                if (o != null) return o;
            }
            return null;
        }
    }

    internal static class Geometry3
    {
        public static double PointSegmentDistance(double[] p, double[] a, double[] b)
        {
            var ab = Num.Sub(b, a);
            double l2 = Num.Dot(ab, ab);
            double t = l2 < 1e-24 ? 0 : Math.Max(0, Math.Min(1, Num.Dot(Num.Sub(p, a), ab) / l2));
            return Num.Len(Num.Sub(p, Num.Add(a, Num.Mul(ab, t))));
        }

        public static double PointLineDistance(SketchPoint p, SketchSegment line)
        {
            double lx = line.End.PX - line.Start.PX, ly = line.End.PY - line.Start.PY;
            double l = Math.Sqrt(lx * lx + ly * ly);
            if (l < 1e-12) return Math.Sqrt(Math.Pow(p.PX - line.Start.PX, 2) + Math.Pow(p.PY - line.Start.PY, 2));
            return Math.Abs((p.PX - line.Start.PX) * ly - (p.PY - line.Start.PY) * lx) / l;
        }

        public static bool RayFace(double[] p, double[] d, Face2 f, double tol, out double t, out double[] q)
        {
            t = 0; q = null;
            if (f.Planar)
            {
                double den = Num.Dot(d, f.N);
                if (Math.Abs(den) < 1e-12) return false;
                t = Num.Dot(Num.Sub(f.C, p), f.N) / den;
                if (t < -tol) return false;
                q = Num.Add(p, Num.Mul(d, t));
                var w = Num.Sub(q, f.C);
                return Math.Abs(Num.Dot(w, f.U)) <= f.HalfU + tol && Math.Abs(Num.Dot(w, f.V)) <= f.HalfV + tol;
            }
            // cylinder: |(x - C) - ((x - C).n) n| = R with 0 <= (x - C).n <= Height
            var n = Num.Unit(f.N);
            var m = Num.Sub(p, f.C);
            var dp = Num.Sub(d, Num.Mul(n, Num.Dot(d, n)));
            var mp = Num.Sub(m, Num.Mul(n, Num.Dot(m, n)));
            double A = Num.Dot(dp, dp), B = 2 * Num.Dot(dp, mp), Cc = Num.Dot(mp, mp) - f.Radius * f.Radius;
            if (A < 1e-18) return false;
            double disc = B * B - 4 * A * Cc;
            if (disc < 0) return false;
            double sq = Math.Sqrt(disc);
            foreach (var tt in new[] { (-B - sq) / (2 * A), (-B + sq) / (2 * A) })
            {
                if (tt < -tol) continue;
                var qq = Num.Add(p, Num.Mul(d, tt));
                double h = Num.Dot(Num.Sub(qq, f.C), n);
                if (h >= -tol && h <= f.Height + tol) { t = tt; q = qq; return true; }
            }
            return false;
        }
    }

    internal static class BlockBuilder
    {
        static readonly string[] FaceKeys = { "+X", "-X", "+Y", "-Y", "+Z", "-Z" };

        public static void Build(ModelDoc2 doc)
        {
            var bosses = doc.Features.Where(f => f.TypeName == "Extrusion" && !f.IsCut && f.Profile != null && !f.Suppressed).ToList();
            double[] box = null;
            foreach (var b in bosses)
            {
                var bb = ExtrusionBox(b);
                if (bb == null) continue;
                box = box == null ? bb : new[] { Math.Min(box[0], bb[0]), Math.Min(box[1], bb[1]), Math.Min(box[2], bb[2]), Math.Max(box[3], bb[3]), Math.Max(box[4], bb[4]), Math.Max(box[5], bb[5]) };
            }
            doc.BlockBox = box;
            var owner = bosses.FirstOrDefault();
            // Each boss extrusion after the first is left with no faces, so its GetFaces gives
            // null; in SolidWorks every boss that adds material has faces of its own.
            foreach (var f in doc.Features.Where(f => f.TypeName == "Extrusion" && f != owner && !f.StaticFaces)) f.Faces.Clear();
            // The six box faces always keep the full size of the box: later cuts and chamfers add
            // faces of their own but never trim these, unlike SolidWorks, where a cut or chamfer
            // reshapes the faces it meets.
            if (owner != null && box != null) UpdateBox(doc, owner, box);
            // sketches on faces stay on their face's plane
            foreach (var sk in doc.Features.OfType<Sketch>())
            {
                var face = sk.PlaneEntity as Face2;
                if (face == null || !face.Planar) continue;
                var a = sk.SketchToModel.A;
                var o = new[] { a[9], a[10], a[11] };
                var shift = Num.Mul(face.N, Num.Dot(Num.Sub(face.C, o), face.N));
                a[9] += shift[0]; a[10] += shift[1]; a[11] += shift[2];
            }
            // faces read from a file follow their feature's sketch point
            foreach (var f in doc.Features.Where(f => f.StaticFaces && f.AnchorSketch != null && f.AnchorSketch.Points.Count > 0))
            {
                var cur = f.AnchorSketch.Points[0].ModelPoint();
                if (f.AnchorAt == null) { f.AnchorAt = cur; continue; }
                var delta = Num.Sub(cur, f.AnchorAt);
                if (Num.Len(delta) < 1e-15) continue;
                // Faces read from the file only move with the anchor point; they are never resized
                // or turned, whereas SolidWorks regenerates a feature's faces from its changed
                // definition.
                foreach (var fc in f.Faces) fc.C = Num.Add(fc.C, delta);
                f.AnchorAt = cur;
            }
            foreach (var f in doc.Features.Where(f => f.IsCut && f.Profile != null && !f.StaticFaces)) BuildCut(doc, f);
            foreach (var f in doc.Features.Where(f => f.TypeName == "Chamfer" && !f.StaticFaces)) BuildChamfer(doc, f);
        }

        static double Dim(Feature f, int i) { return f.Dims.Count > i ? f.Dims[i].Dim.Value : 0; }

        static double[] Normal(Feature f)
        {
            var n = Num.Unit(f.Profile.SketchToModel.ApplyVector(new[] { 0.0, 0, 1 }));
            return f.FlipDirection ? Num.Mul(n, -1) : n;
        }

        static double[] ExtrusionBox(Feature f)
        {
            var b = f.Profile.Bounds();
            if (b == null) return null;
            var n = Normal(f);
            double fwd = Dim(f, 0), back = f.SingleDirection ? 0 : Dim(f, 1);
            var pts = new List<double[]>();
            foreach (var x in new[] { b[0], b[2] })
                foreach (var y in new[] { b[1], b[3] })
                {
                    var p = f.Profile.ToModel(x, y);
                    pts.Add(Num.Add(p, Num.Mul(n, fwd)));
                    pts.Add(Num.Sub(p, Num.Mul(n, back)));
                    pts.Add(p);
                }
            return new[] { pts.Min(p => p[0]), pts.Min(p => p[1]), pts.Min(p => p[2]), pts.Max(p => p[0]), pts.Max(p => p[1]), pts.Max(p => p[2]) };
        }

        static void UpdateBox(ModelDoc2 doc, Feature owner, double[] b)
        {
            double[] min = { b[0], b[1], b[2] }, max = { b[3], b[4], b[5] };
            double[] c = { (min[0] + max[0]) / 2, (min[1] + max[1]) / 2, (min[2] + max[2]) / 2 };
            double[] half = { (max[0] - min[0]) / 2, (max[1] - min[1]) / 2, (max[2] - min[2]) / 2 };
            if (owner.Faces.Count != 6 || owner.Faces.Any(f => !FaceKeys.Contains(f.Key)))
            {
                owner.Faces.Clear();
                foreach (var k in FaceKeys) owner.Faces.Add(new Face2 { Doc = doc, OwnerFeature = owner, Key = k });
            }
            var byKey = owner.Faces.ToDictionary(f => f.Key);
            for (int axis = 0; axis < 3; axis++)
            {
                int ua = (axis + 1) % 3, va = (axis + 2) % 3;
                if (axis == 1) { ua = 0; va = 2; }
                if (axis == 2) { ua = 0; va = 1; }
                foreach (var sign in new[] { 1, -1 })
                {
                    var f = byKey[(sign > 0 ? "+" : "-") + "XYZ"[axis]];
                    f.Planar = true;
                    f.N = Unit(axis, sign);
                    f.C = Num.Copy3(c);
                    f.C[axis] = sign > 0 ? max[axis] : min[axis];
                    f.U = Unit(ua, 1); f.V = Unit(va, 1);
                    f.HalfU = half[ua]; f.HalfV = half[va];
                    f.Edges.Clear();
                }
            }
            // edges: along each axis, at the four combinations of the other two bounds
            var edges = doc.BoxEdges;
            for (int axis = 0; axis < 3; axis++)
            {
                int a1 = axis == 0 ? 1 : 0, a2 = axis == 2 ? 1 : 2;
                foreach (var s1 in new[] { -1, 1 })
                    foreach (var s2 in new[] { -1, 1 })
                    {
                        string k1 = (s1 > 0 ? "+" : "-") + "XYZ"[a1], k2 = (s2 > 0 ? "+" : "-") + "XYZ"[a2];
                        string key = "XYZ"[axis] + ":" + k1 + k2;
                        Edge e;
                        if (!edges.TryGetValue(key, out e)) { e = new Edge { Doc = doc, Key = key }; edges[key] = e; }
                        var s = new double[3]; var en = new double[3];
                        s[axis] = min[axis]; en[axis] = max[axis];
                        s[a1] = en[a1] = s1 > 0 ? max[a1] : min[a1];
                        s[a2] = en[a2] = s2 > 0 ? max[a2] : min[a2];
                        e.S = s; e.E = en;
                        e.F1 = byKey[k1]; e.F2 = byKey[k2];
                        e.F1.Edges.Add(e); e.F2.Edges.Add(e);
                    }
            }
            foreach (var sx in new[] { -1, 1 })
                foreach (var sy in new[] { -1, 1 })
                    foreach (var sz in new[] { -1, 1 })
                    {
                        string key = (sx > 0 ? "+X" : "-X") + (sy > 0 ? "+Y" : "-Y") + (sz > 0 ? "+Z" : "-Z");
                        Vertex v;
                        if (!doc.BoxVertices.TryGetValue(key, out v)) { v = new Vertex { Doc = doc }; doc.BoxVertices[key] = v; }
                        v.P = new[] { sx > 0 ? max[0] : min[0], sy > 0 ? max[1] : min[1], sz > 0 ? max[2] : min[2] };
                    }
        }

        static double[] Unit(int axis, int sign)
        {
            var v = new double[3];
            v[axis] = sign;
            return v;
        }

        static void BuildCut(ModelDoc2 doc, Feature f)
        {
            var s = f.Profile;
            var n = Num.Mul(Normal(f), -1);    // a cut runs into the material, against the sketch normal (Dir reverses it)
            var origin = s.SketchToModel.ApplyPoint(new[] { 0.0, 0, 0 });
            double fwd = Dim(f, 0), back = f.SingleDirection ? 0 : Dim(f, 1);
            // Through Next is handled like Through All here and reaches the far side of the block
            // box, whereas SolidWorks ends a Through Next cut at the first surface it meets.
            if (f.EndCondition == 1 || f.EndCondition == 2) fwd = Through(doc, origin, n, fwd);
            if (!f.SingleDirection && (f.EndCondition == 1 || f.EndCondition == 2)) back = Through(doc, origin, Num.Mul(n, -1), back);
            var bounds = s.Bounds();
            var centroid = bounds == null ? origin : s.ToModel((bounds[0] + bounds[2]) / 2, (bounds[1] + bounds[3]) / 2);
            var keep = new List<Face2>();
            int i = 0;
            foreach (var seg in s.Segments)
            {
                i++;
                string key = "F" + i;
                var face = f.Faces.FirstOrDefault(x => x.Key == key) ?? new Face2 { Doc = doc, OwnerFeature = f, Key = key };
                if (seg.Kind == 0 && seg.Start != null && seg.End != null)
                {
                    var a = seg.Start.ModelPoint(); var b = seg.End.ModelPoint();
                    var mid = Num.Mul(Num.Add(a, b), 0.5);
                    face.Planar = true;
                    face.U = Num.Unit(Num.Sub(b, a)); face.HalfU = Num.Len(Num.Sub(b, a)) / 2;
                    face.V = n; face.HalfV = (fwd + back) / 2;
                    face.C = Num.Add(mid, Num.Mul(n, (fwd - back) / 2));
                    var nn = Num.Unit(Num.Cross(face.U, n));
                    if (Num.Dot(nn, Num.Sub(centroid, mid)) < 0) nn = Num.Mul(nn, -1);
                    face.N = nn;
                }
                else if (seg.Kind == 1 && seg.Center != null)
                {
                    face.Planar = false;
                    face.N = n;
                    face.C = Num.Sub(seg.Center.ModelPoint(), Num.Mul(n, back));
                    face.Radius = seg.Radius;
                    face.Height = fwd + back;
                }
                else continue;
                keep.Add(face);
            }
            if (f.EndCondition == 0 && bounds != null)
            {
                var floor = f.Faces.FirstOrDefault(x => x.Key == "B") ?? new Face2 { Doc = doc, OwnerFeature = f, Key = "B" };
                var x0 = s.SketchToModel.ApplyVector(new[] { 1.0, 0, 0 });
                var y0 = s.SketchToModel.ApplyVector(new[] { 0.0, 1, 0 });
                floor.Planar = true;
                floor.C = Num.Add(centroid, Num.Mul(n, fwd));
                floor.U = Num.Unit(x0); floor.V = Num.Unit(y0);
                floor.HalfU = (bounds[2] - bounds[0]) / 2; floor.HalfV = (bounds[3] - bounds[1]) / 2;
                floor.N = Num.Mul(n, -1);
                keep.Add(floor);
            }
            f.Faces.Clear();
            f.Faces.AddRange(keep);
        }

        // Distance from the point along n to the far side of the block (at least min).
        static double Through(ModelDoc2 doc, double[] origin, double[] n, double min)
        {
            var b = doc.BlockBox;
            if (b == null) return min;
            double best = min;
            foreach (var x in new[] { b[0], b[3] })
                foreach (var y in new[] { b[1], b[4] })
                    foreach (var z in new[] { b[2], b[5] })
                        best = Math.Max(best, Num.Dot(Num.Sub(new[] { x, y, z }, origin), n));
            return best;
        }

        static void BuildChamfer(ModelDoc2 doc, Feature f)
        {
            double d1 = Dim(f, 0);
            double d2 = f.Dims.Count > 1 ? (f.Dims[1].Dim.Kind == DimKind.Angle ? d1 * Math.Tan(f.Dims[1].Dim.Value) : f.Dims[1].Dim.Value) : d1;
            var keep = new List<Face2>();
            int i = 0;
            foreach (var e in f.ChamferEdges)
            {
                i++;
                string key = "F" + i;
                var face = f.Faces.FirstOrDefault(x => x.Key == key) ?? new Face2 { Doc = doc, OwnerFeature = f, Key = key };
                double[] s = e[0], en = e[1], n1 = e[2], n2 = e[3];
                var p1 = Num.Add(Num.Mul(Num.Add(s, en), 0.5), Num.Mul(n1, -d1));
                var p2 = Num.Add(Num.Mul(Num.Add(s, en), 0.5), Num.Mul(n2, -d2));
                face.Planar = true;
                face.U = Num.Unit(Num.Sub(en, s)); face.HalfU = Num.Len(Num.Sub(en, s)) / 2;
                face.V = Num.Unit(Num.Sub(p2, p1)); face.HalfV = Num.Len(Num.Sub(p2, p1)) / 2;
                face.C = Num.Mul(Num.Add(p1, p2), 0.5);
                var nn = Num.Unit(Num.Cross(face.U, face.V));
                if (Num.Dot(nn, Num.Add(n1, n2)) < 0) nn = Num.Mul(nn, -1);
                face.N = nn;
                keep.Add(face);
            }
            f.Faces.Clear();
            f.Faces.AddRange(keep);
        }
    }
}
