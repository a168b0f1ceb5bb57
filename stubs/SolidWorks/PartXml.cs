// Stand-in for the SolidWorks API (the CAD host), written for this project.
// The stand-in's own plain XML file format for parts (and drawings), written by
// ModelDoc2.SaveAs(FileName) and read by SldWorks.OpenDoc(FileName, Type). Lengths in metres,
// angles in radians, vectors as "x y z", transforms as the API's 16 numbers.
//
// <part title="Part1">
//   <preference id="47" value="3"/>                           (document property: swUnitsLinear = swINCHES)
//   <feature name="Front Plane" type="RefPlane" id="1" origin="0 0 0" x="1 0 0" y="0 1 0" normal="0 0 1"/>
//   ... (Top Plane, Right Plane)
//   <feature name="Sketch1" type="ProfileFeature" id="4" on="Front Plane" transform="1 0 0 0 1 0 0 0 1 0 0 0 1 0 0 0">
//     <parent name="Front Plane"/>
//     <point name="Point1" x="0" y="0" fixed="true"/>            (sketch coordinates)
//     <line name="Line1" start="Point1" end="Point2" rect="1"/>  (rect: lines of one rectangle, in order)
//     <arc name="Arc1" center="Point5" radius="0.005"/>
//     <dimension name="D1" fullName="D1@Sketch1@Part1" value="0.1" kind="LineLength" segment="Line1"/>
//     <dimension name="D3" value="0.02" kind="PointDistance" p1="Point1" p2="Point5"/>  (also horizontal="true")
//   </feature>
//   <feature name="Boss-Extrude1" type="Extrusion" id="5" profile="Sketch1" reverse="true" single="true" end="0">
//     <sub name="Sketch1"/> <parent name="Sketch1"/>
//     <dimension name="D1" fullName="D1@Boss-Extrude1@Part1" value="0.05" kind="Depth"/>
//   </feature>
//   <feature name="RevCut1" type="RevCut" id="8">                 (a cavity given with its own faces)
//     <sub name="Sketch2"/> <sub name="CavityAttribute1"/>
//     <face key="F1" type="cylinder" centre="0.02 -0.02 0" axis="0 0 -1" radius="0.005" height="0.03"/>
//     <face key="F2" type="plane" centre="0.02 -0.02 -0.03" u="1 0 0" v="0 1 0" halfU="0.005" halfV="0.005" normal="0 0 1"/>
//   </feature>
//   <feature name="Chamfer1" type="Chamfer" id="9" chamferType="2">     (swChamferType_e as given)
//     <chamferEdge start="0.1 -0.08 -0.05" end="0.1 0 -0.05" n1="1 0 0" n2="0 0 -1"/> <dimension name="D1" ... kind="Depth"/>
//   </feature>
//   <feature name="VESTSWMDTOOLSBLOCKATTRIBUTESET" type="Attribute" definition="VESTSWMDTOOLSBLOCKATTRIBUTESET" owner="">
//     <parameter name="BlockLength" type="1" value="D1@Sketch1@Part1"/>   (type: swParamType_e)
//   </feature>
//   <body box="0 -0.08 -0.05 0.1 0 0"/>                          (written for reading; recomputed on load)
// </part>
// An attribute's owner is "" (the document), "feature:NAME", "face:FEATURE:KEY" (block faces have
// keys +X -X +Y -Y +Z -Z; cut faces F1, F2, ...) or "edge:KEY" (block edges, e.g. "X:-Y-Z").
// Sub-features are listed with <sub>; a feature is also in the top-level list in file order.
// A drawing: <drawing title="Draw1"><view name="Sheet1" transform="..."><annotation text="A" layer=""/></view></drawing>
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>
    /// Writes parts and drawings to a plain XML file and reads them back, whereas SolidWorks itself
    /// keeps documents in its own native file formats rather than XML. Save writes a part's integer
    /// preferences, then each feature with its geometry, dimensions, attribute parameters and sub
    /// and parent links, then the block box; a drawing gets its views and their annotations. Load
    /// first creates every feature so that names can be looked up, then reads sketch geometry, then
    /// links, dimensions, chamfer edges and stored faces. It rebuilds, resolves sketch planes and
    /// attribute owners against the built body, and rebuilds again. A file that does not exist
    /// gives null.
    /// </summary>
    internal static class PartXml
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        static string N(double d) { return d.ToString("R", Inv); }
        static string V(double[] v) { return string.Join(" ", v.Select(N)); }
        static double[] P(string s)
        {
            if (string.IsNullOrWhiteSpace(s)) return new double[] { 0, 0, 0 };
            return s.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Select(x => double.Parse(x, Inv)).ToArray();
        }
        static double D(XElement e, string a, double def = 0) { var x = e.Attribute(a); return x == null ? def : double.Parse(x.Value, Inv); }
        static string S(XElement e, string a, string def = "") { var x = e.Attribute(a); return x == null ? def : x.Value; }
        static bool B(XElement e, string a, bool def = false) { var x = e.Attribute(a); return x == null ? def : string.Equals(x.Value, "true", StringComparison.OrdinalIgnoreCase) || x.Value == "1"; }

        // ---- save ----

        public static void Save(ModelDoc2 doc, string fileName)
        {
            doc.EnsureBuilt();
            XElement root;
            if (doc is DrawingDoc dd)
            {
                root = new XElement("drawing", new XAttribute("title", doc.Title));
                foreach (var v in dd.Views)
                {
                    var ve = new XElement("view", new XAttribute("name", v.ViewName), new XAttribute("transform", V(v.Xform.A)));
                    foreach (var a in v.Annotations)
                        ve.Add(new XElement("annotation", new XAttribute("text", a.TextValue), new XAttribute("layer", a.LayerName), new XAttribute("position", V(a.Position))));
                    root.Add(ve);
                }
            }
            else
            {
                root = new XElement("part", new XAttribute("title", doc.Title));
                foreach (var kv in doc.Extension.IntegerPrefs) root.Add(new XElement("preference", new XAttribute("id", kv.Key), new XAttribute("value", kv.Value)));
                foreach (var f in doc.Features) root.Add(SaveFeature(doc, f));
                if (doc.BlockBox != null) root.Add(new XElement("body", new XAttribute("box", V(doc.BlockBox))));
            }
            new XDocument(root).Save(fileName);
        }

        static XElement SaveFeature(ModelDoc2 doc, Feature f)
        {
            var e = new XElement("feature", new XAttribute("name", f.FeatName), new XAttribute("type", f.TypeName), new XAttribute("id", f.Id));
            if (f.Suppressed) e.Add(new XAttribute("suppressed", "true"));
            if (f is RefPlane rp)
            {
                e.Add(new XAttribute("origin", V(rp.Origin)), new XAttribute("x", V(rp.XDir)), new XAttribute("y", V(rp.YDir)), new XAttribute("normal", V(rp.NormalDir)));
            }
            if (f is Sketch s)
            {
                e.Add(new XAttribute("on", EntityRef(s.PlaneEntity)), new XAttribute("transform", V(s.SketchToModel.A)));
            }
            if (f is Attribute at)
            {
                e.Add(new XAttribute("definition", at.Def == null ? "" : at.Def.DefName), new XAttribute("owner", EntityRef(at.OwnerEntity)));
            }
            if (f.Profile != null)
            {
                e.Add(new XAttribute("profile", f.Profile.FeatName), new XAttribute("reverse", f.FlipDirection ? "true" : "false"),
                      new XAttribute("single", f.SingleDirection ? "true" : "false"), new XAttribute("end", f.EndCondition));
            }
            if (f.Material != null) e.Add(new XAttribute("material", V(f.Material)));
            if (f.TypeName == "Chamfer") e.Add(new XAttribute("chamferType", f.ChamferType));
            foreach (var sub in f.SubFeatures) e.Add(new XElement("sub", new XAttribute("name", sub.FeatName)));
            foreach (var par in f.ParentFeatures) e.Add(new XElement("parent", new XAttribute("name", par.FeatName)));
            if (f is Sketch sk)
            {
                foreach (var p in sk.Points)
                {
                    var pe = new XElement("point", new XAttribute("name", p.PName), new XAttribute("x", N(p.PX)), new XAttribute("y", N(p.PY)));
                    if (p.Fixed) pe.Add(new XAttribute("fixed", "true"));
                    e.Add(pe);
                }
                var rects = sk.Segments.Where(x => x.Rect != null).Select(x => x.Rect).Distinct().ToList();
                foreach (var seg in sk.Segments)
                {
                    XElement se;
                    if (seg.Kind == 1) se = new XElement("arc", new XAttribute("name", seg.SName), new XAttribute("center", seg.Center == null ? "" : seg.Center.PName), new XAttribute("radius", N(seg.Radius)));
                    else if (seg.Kind == 4) se = new XElement("text", new XAttribute("name", seg.SName), new XAttribute("value", seg.TextValue));
                    else
                    {
                        se = new XElement("line", new XAttribute("name", seg.SName), new XAttribute("start", seg.Start.PName), new XAttribute("end", seg.End.PName));
                        if (seg.Rect != null) se.Add(new XAttribute("rect", rects.IndexOf(seg.Rect) + 1));
                    }
                    e.Add(se);
                }
                foreach (var c in sk.Coincident)
                    e.Add(new XElement("coincident", new XAttribute("p1", c.Item1.PName), new XAttribute("p2", c.Item2.PName)));
            }
            foreach (var ddim in f.Dims)
            {
                var d = ddim.Dim;
                var de = new XElement("dimension", new XAttribute("name", d.DimName), new XAttribute("fullName", d.FullName), new XAttribute("value", N(d.Value)), new XAttribute("kind", d.Kind.ToString()));
                if (d.Seg != null) de.Add(new XAttribute("segment", d.Seg.SName));
                if (d.P1 != null) de.Add(new XAttribute("p1", d.P1.PName));
                if (d.P2 != null) de.Add(new XAttribute("p2", d.P2.PName));
                if (d.Horizontal) de.Add(new XAttribute("horizontal", "true"));
                if (d.Vertical) de.Add(new XAttribute("vertical", "true"));
                e.Add(de);
            }
            if (f is Attribute a2)
            {
                foreach (var p in a2.Params)
                    e.Add(new XElement("parameter", new XAttribute("name", p.PName), new XAttribute("type", p.PType),
                          new XAttribute("value", p.PType == 1 ? p.StringValue : N(p.DoubleValue))));
            }
            foreach (var ce in f.ChamferEdges)
                e.Add(new XElement("chamferEdge", new XAttribute("start", V(ce[0])), new XAttribute("end", V(ce[1])), new XAttribute("n1", V(ce[2])), new XAttribute("n2", V(ce[3]))));
            if (f.StaticFaces || (f.Profile == null && f.TypeName != "Extrusion" && f.TypeName != "Chamfer"))
            {
                foreach (var face in f.Faces) e.Add(SaveFace(face));
            }
            return e;
        }

        static XElement SaveFace(Face2 f)
        {
            if (f.Planar)
                return new XElement("face", new XAttribute("key", f.Key), new XAttribute("type", "plane"), new XAttribute("centre", V(f.C)),
                    new XAttribute("u", V(f.U)), new XAttribute("v", V(f.V)), new XAttribute("halfU", N(f.HalfU)), new XAttribute("halfV", N(f.HalfV)), new XAttribute("normal", V(f.N)));
            return new XElement("face", new XAttribute("key", f.Key), new XAttribute("type", "cylinder"), new XAttribute("centre", V(f.C)),
                new XAttribute("axis", V(f.N)), new XAttribute("radius", N(f.Radius)), new XAttribute("height", N(f.Height)));
        }

        static string EntityRef(Entity e)
        {
            if (e == null) return "";
            if (e is Feature f) return "feature:" + f.FeatName;
            if (e is Face2 face) return "face:" + (face.OwnerFeature == null ? "" : face.OwnerFeature.FeatName) + ":" + face.Key;
            if (e is Edge edge) return "edge:" + edge.Key;
            return "";
        }

        // ---- load ----

        public static ModelDoc2 Load(SldWorks app, string fileName)
        {
            if (!File.Exists(fileName)) return null;
            var root = XDocument.Load(fileName).Root;
            if (root == null) return null;
            string title = S(root, "title", Path.GetFileNameWithoutExtension(fileName));
            if (root.Name.LocalName == "drawing")
            {
                var dd = new DrawingDoc(app, title);
                foreach (var ve in root.Elements("view"))
                {
                    var v = new View { Doc = dd, ViewName = S(ve, "name") };
                    if (ve.Attribute("transform") != null) v.Xform = new MathTransform(P(S(ve, "transform")));
                    foreach (var ae in ve.Elements("annotation"))
                    {
                        var a = new Annotation { Doc = dd, TextValue = S(ae, "text"), LayerName = S(ae, "layer") };
                        if (ae.Attribute("position") != null) a.Position = P(S(ae, "position"));
                        a.Owner = a;
                        v.Annotations.Add(a);
                    }
                    dd.Views.Add(v);
                }
                return dd;
            }
            var doc = new PartDoc(app, title);
            var pending = new List<Tuple<Feature, XElement>>();
            foreach (var pe in root.Elements("preference")) doc.Extension.IntegerPrefs[(int)D(pe, "id")] = (int)D(pe, "value");
            foreach (var fe in root.Elements("feature"))
            {
                string type = S(fe, "type");
                Feature f;
                if (type == "RefPlane")
                    f = new RefPlane { Origin = P(S(fe, "origin", "0 0 0")), XDir = P(S(fe, "x", "1 0 0")), YDir = P(S(fe, "y", "0 1 0")), NormalDir = P(S(fe, "normal", "0 0 1")) };
                else if (type == "ProfileFeature") f = new Sketch();
                else if (type == "Attribute") f = new Attribute();
                else f = new Feature { TypeName = type, IsCut = type.IndexOf("Cut", StringComparison.OrdinalIgnoreCase) >= 0 };
                doc.AddFeature(f, S(fe, "name"));
                if (fe.Attribute("id") != null) { f.Id = (int)D(fe, "id"); }
                f.Suppressed = B(fe, "suppressed");
                if (fe.Attribute("material") != null) f.Material = P(S(fe, "material"));
                f.ChamferType = (int)D(fe, "chamferType");
                pending.Add(Tuple.Create(f, fe));
            }
            doc.FeatureIdCounter = doc.Features.Count == 0 ? 0 : doc.Features.Max(x => x.Id);
            // sketches' geometry first (dimensions of other features refer to nothing in them)
            foreach (var pf in pending)
            {
                var f = pf.Item1; var fe = pf.Item2;
                if (f is Sketch s) LoadSketch(doc, s, fe);
            }
            foreach (var pf in pending)
            {
                var f = pf.Item1; var fe = pf.Item2;
                foreach (var se in fe.Elements("sub"))
                {
                    var sub = doc.FindFeature(S(se, "name"));
                    if (sub != null && sub != f && !f.SubFeatures.Contains(sub)) { f.SubFeatures.Add(sub); if (sub.Owner == null) sub.Owner = f; }
                }
                foreach (var pe in fe.Elements("parent"))
                {
                    var par = doc.FindFeature(S(pe, "name"));
                    if (par != null && par != f && !f.ParentFeatures.Contains(par)) f.ParentFeatures.Add(par);
                }
                if (fe.Attribute("profile") != null)
                {
                    f.Profile = doc.FindFeature(S(fe, "profile")) as Sketch;
                    f.FlipDirection = B(fe, "reverse");
                    f.SingleDirection = B(fe, "single", true);
                    f.EndCondition = (int)D(fe, "end");
                }
                if (!(f is Sketch))
                {
                    foreach (var de in fe.Elements("dimension"))
                    {
                        DimKind kind;
                        if (!Enum.TryParse(S(de, "kind", "Other"), out kind)) kind = DimKind.Other;
                        var dd = doc.AddFeatureDim(f, D(de, "value"), kind);
                        dd.Dim.DimName = S(de, "name", dd.Dim.DimName);
                    }
                }
                foreach (var ce in fe.Elements("chamferEdge"))
                    f.ChamferEdges.Add(new[] { P(S(ce, "start")), P(S(ce, "end")), P(S(ce, "n1")), P(S(ce, "n2")) });
                var faces = fe.Elements("face").ToList();
                if (faces.Count > 0)
                {
                    f.StaticFaces = true;
                    foreach (var fa in faces)
                    {
                        var face = new Face2 { Doc = doc, OwnerFeature = f, Key = S(fa, "key", "F" + (f.Faces.Count + 1)) };
                        if (S(fa, "type", "plane") == "cylinder")
                        {
                            face.Planar = false; face.C = P(S(fa, "centre")); face.N = Num.Unit(P(S(fa, "axis", "0 0 1")));
                            face.Radius = D(fa, "radius"); face.Height = D(fa, "height");
                        }
                        else
                        {
                            face.C = P(S(fa, "centre")); face.U = Num.Unit(P(S(fa, "u", "1 0 0"))); face.V = Num.Unit(P(S(fa, "v", "0 1 0")));
                            face.HalfU = D(fa, "halfU"); face.HalfV = D(fa, "halfV");
                            face.N = fa.Attribute("normal") != null ? Num.Unit(P(S(fa, "normal"))) : Num.Unit(Num.Cross(face.U, face.V));
                        }
                        f.Faces.Add(face);
                    }
                }
            }
            foreach (var f in doc.Features.Where(x => x.StaticFaces))
                f.AnchorSketch = f.SubFeatures.Concat(f.ParentFeatures).OfType<Sketch>().FirstOrDefault(x => x.Points.Count > 0);
            doc.Rebuild();
            // owners and parameters of attributes, and the planes sketches lie on (after the body exists)
            foreach (var pf in pending)
            {
                var f = pf.Item1; var fe = pf.Item2;
                if (f is Sketch s && fe.Attribute("on") != null)
                {
                    s.PlaneEntity = ResolveRef(doc, S(fe, "on"));
                    // a sketch on a face given without its transform lies on the face's plane
                    if (fe.Attribute("transform") == null && s.PlaneEntity is Face2 onFace && onFace.Planar) s.SketchToModel = ModelDoc2.FrameOnPlane(onFace.N, onFace.C);
                    if (s.PlaneEntity is Feature pfeat && !s.ParentFeatures.Contains(pfeat)) s.ParentFeatures.Add(pfeat);
                    else if (s.PlaneEntity is Face2 pface && pface.OwnerFeature != null && !s.ParentFeatures.Contains(pface.OwnerFeature)) s.ParentFeatures.Add(pface.OwnerFeature);
                }
                if (f is Attribute a)
                {
                    string defName = S(fe, "definition", f.FeatName);
                    AttributeDef def;
                    if (!app.AttributeDefs.TryGetValue(defName.ToUpperInvariant(), out def))
                    {
                        def = new AttributeDef { App = app, DefName = defName };
                        foreach (var pe in fe.Elements("parameter"))
                            def.Params.Add((S(pe, "name"), (int)D(pe, "type"), 0.0));
                        def.Register();
                    }
                    a.Def = def;
                    a.OwnerEntity = ResolveRef(doc, S(fe, "owner"));
                    if (a.OwnerEntity is Feature of && a.Owner == null && !of.SubFeatures.Contains(a)) { a.Owner = of; of.SubFeatures.Add(a); }
                    foreach (var pe in fe.Elements("parameter"))
                    {
                        var p = new Parameter { PName = S(pe, "name"), PType = (int)D(pe, "type") };
                        p.SetStringValue2(S(pe, "value"), 0, null);
                        a.Params.Add(p);
                    }
                }
            }
            // once more with the sketches on their planes; faces from the file start where they are
            foreach (var f in doc.Features) f.AnchorAt = null;
            doc.Rebuild();
            doc.LastAdded = doc.Features.LastOrDefault();
            return doc;
        }

        static void LoadSketch(ModelDoc2 doc, Sketch s, XElement fe)
        {
            if (fe.Attribute("transform") != null) s.SketchToModel = new MathTransform(P(S(fe, "transform")));
            else if (fe.Attribute("on") != null && doc.FindFeature(StripFeature(S(fe, "on"))) is RefPlane rp) s.SketchToModel = rp.PlaneToModel();
            var pts = new Dictionary<string, SketchPoint>(StringComparer.OrdinalIgnoreCase);
            foreach (var pe in fe.Elements("point"))
            {
                var p = new SketchPoint { Owner = s, PName = S(pe, "name"), PX = D(pe, "x"), PY = D(pe, "y"), Fixed = B(pe, "fixed") };
                s.Points.Add(p);
                pts[p.PName] = p;
            }
            var segs = new Dictionary<string, SketchSegment>(StringComparer.OrdinalIgnoreCase);
            var rects = new Dictionary<string, SketchRect>();
            foreach (var se in fe.Elements())
            {
                SketchSegment seg = null;
                string name = S(se, "name");
                switch (se.Name.LocalName)
                {
                    case "line":
                        SketchPoint a, b;
                        if (!pts.TryGetValue(S(se, "start"), out a) || !pts.TryGetValue(S(se, "end"), out b)) continue;
                        seg = new SketchSegment { Owner = s, Kind = 0, Start = a, End = b, SName = name };
                        string r = S(se, "rect");
                        if (r != "")
                        {
                            SketchRect rect;
                            if (!rects.TryGetValue(r, out rect)) { rect = new SketchRect(); rects[r] = rect; }
                            int k = Array.IndexOf(rect.Lines, null);
                            if (k >= 0) { rect.Lines[k] = seg; rect.Corners[k] = a; seg.Rect = rect; }
                        }
                        break;
                    case "arc":
                        SketchPoint c;
                        pts.TryGetValue(S(se, "center"), out c);
                        seg = new SketchSegment { Owner = s, Kind = 1, Center = c, Radius = D(se, "radius"), SName = name };
                        break;
                    case "text":
                        seg = new SketchSegment { Owner = s, Kind = 4, TextValue = S(se, "value"), SName = name };
                        break;
                }
                if (seg == null) continue;
                s.Segments.Add(seg);
                segs[name] = seg;
            }
            foreach (var rect in rects.Values.Where(x => Array.IndexOf(x.Lines, null) >= 0).ToList())
                foreach (var l in rect.Lines.Where(l => l != null)) l.Rect = null;
            foreach (var ce in fe.Elements("coincident"))
            {
                SketchPoint a, b;
                if (pts.TryGetValue(S(ce, "p1"), out a) && pts.TryGetValue(S(ce, "p2"), out b)) s.Coincident.Add(Tuple.Create(a, b));
            }
            s.PointCounter = Count(s.Points.Select(p => p.PName), "Point");
            s.LineCounter = Count(s.Segments.Select(x => x.SName), "Line");
            s.ArcCounter = Count(s.Segments.Select(x => x.SName), "Arc");
            foreach (var de in fe.Elements("dimension"))
            {
                DimKind kind;
                if (!Enum.TryParse(S(de, "kind", "Other"), out kind)) kind = DimKind.Other;
                var dd = doc.AddFeatureDim(s, D(de, "value"), kind);
                var d = dd.Dim;
                d.DimName = S(de, "name", d.DimName);
                SketchSegment sg; SketchPoint p1, p2;
                if (segs.TryGetValue(S(de, "segment"), out sg)) d.Seg = sg;
                if (pts.TryGetValue(S(de, "p1"), out p1)) d.P1 = p1;
                if (pts.TryGetValue(S(de, "p2"), out p2)) d.P2 = p2;
                d.Horizontal = B(de, "horizontal");
                d.Vertical = B(de, "vertical");
            }
        }

        static string StripFeature(string r) { return r.StartsWith("feature:") ? r.Substring(8) : r; }

        static int Count(IEnumerable<string> names, string prefix)
        {
            int n = 0;
            foreach (var nm in names)
            {
                int k;
                if (nm.StartsWith(prefix) && int.TryParse(nm.Substring(prefix.Length), out k)) n = Math.Max(n, k);
            }
            return n;
        }

        static Entity ResolveRef(ModelDoc2 doc, string r)
        {
            if (string.IsNullOrEmpty(r)) return null;
            if (r.StartsWith("feature:")) return doc.FindFeature(r.Substring(8));
            if (r.StartsWith("face:"))
            {
                var rest = r.Substring(5);
                int i = rest.LastIndexOf(':');
                if (i < 0) return null;
                var f = doc.FindFeature(rest.Substring(0, i));
                return f == null ? null : f.Faces.FirstOrDefault(x => x.Key == rest.Substring(i + 1));
            }
            if (r.StartsWith("edge:"))
            {
                Edge e;
                return doc.BoxEdges.TryGetValue(r.Substring(5), out e) ? e : null;
            }
            return doc.FindFeature(r);
        }
    }
}
