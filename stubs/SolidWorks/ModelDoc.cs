// Stand-in for the SolidWorks API (the CAD host), written for this project.
// Documents: ModelDoc2 (the part's feature list, sketch editing, dimensions, selection),
// PartDoc (raises NewSelectionNotify after a user's pick in the graphics window, not after
// selections made by code), DrawingDoc (views with annotations), and the document's helpers:
// ModelDocExtension, FeatureManager, SelectionMgr, SelectData, ModelView, SketchManager.
// Host-side entry point: ModelDoc2.SaveAs(FileName) writes the stand-in's XML (PartXml.cs).
// Sketch coordinates: the Create*/SketchRectangle calls take sketch coordinates (X, Y in the
// sketch plane, Z ignored). Parameter("D1@Sketch1@Part1") looks the dimension up by its first two
// parts; the title part is not compared.
using System;
using System.Collections.Generic;
using System.Linq;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    public delegate int DPartDocEvents_NewSelectionNotifyEventHandler();

    public interface IPartDoc
    {
        Feature FeatureById(int FeatureId);
    }

    public partial class ModelDoc2
    {
        internal SldWorks App;
        internal string Title = "";
        internal int DocType;
        internal List<Feature> Features = new List<Feature>();
        internal SelectionMgr SelMgr;
        internal Feature LastAdded;
        internal Sketch ActiveSketch;
        internal List<Body2> TempBodies = new List<Body2>();
        internal List<Manipulator> Manipulators = new List<Manipulator>();
        internal bool Built;
        internal int FeatureIdCounter;
        internal double[] BlockBox;                  // xmin, ymin, zmin, xmax, ymax, zmax of the body
        internal List<View> Views = new List<View>();
        private readonly ModelDocExtension extension;
        private readonly FeatureManager featureManager;
        private readonly ModelView modelView;
        private readonly ModelViewManager viewManager;
        private readonly SketchManager sketchManager;

        internal ModelDoc2(SldWorks app, string title, int docType)
        {
            App = app;
            Title = title;
            DocType = docType;
            SelMgr = new SelectionMgr { Doc = this };
            extension = new ModelDocExtension { Doc = this };
            featureManager = new FeatureManager { Doc = this };
            modelView = new ModelView { Doc = this };
            viewManager = new ModelViewManager { Doc = this };
            sketchManager = new SketchManager { Doc = this };
        }

        // ---- host-side ----

        public bool SaveAs(string FileName)
        {
            try { PartXml.Save(this, FileName); return true; }
            catch (Exception) { return false; }
        }

        // ---- API ----

        // swDocumentTypes_e (hides object.GetType so VB's doc.GetType gives it).
        public new int GetType() { return DocType; }

        public string GetTitle() { return Title; }

        public object ClearSelection2(bool All)
        {
            SelMgr.Clear();
            return null;
        }

        public SelectionMgr SelectionManager { get { return SelMgr; } }
        public ModelView ActiveView { get { return modelView; } }
        public ModelDocExtension Extension { get { return extension; } }
        public FeatureManager FeatureManager { get { return featureManager; } }
        public ModelViewManager ModelViewManager { get { return viewManager; } }
        public SketchManager SketchManager { get { return sketchManager; } }

        public void SetPickMode() { }

        /// <summary>
        /// X, Y and Z are ignored here, though the host places the dimension text at that point;
        /// what gets dimensioned and how comes only from the current selection, through AddDim.
        /// </summary>
        public DisplayDimension AddDimension2(double X, double Y, double Z) { return AddDim(false); }

        public DisplayDimension AddHorizontalDimension2(double X, double Y, double Z) { return AddDim(true); }

        /// <summary>
        /// Does nothing here, whereas the host clears the document's undo list.
        /// </summary>
        public void ClearUndoList() { }

        public SketchSegment CreateLine2(double XStart, double YStart, double ZStart, double XEnd, double YEnd, double ZEnd)
        {
            var s = ActiveSketch;
            if (s == null) return null;
            var a = PointAt(s, XStart, YStart);
            var b = PointAt(s, XEnd, YEnd);
            var seg = s.NewLine(a, b);
            NotifyChanged();
            return seg;
        }

        public SketchPoint CreatePoint2(double X, double Y, double Z)
        {
            var s = ActiveSketch;
            if (s == null) return null;
            var p = s.NewPoint(X, Y);
            NotifyChanged();
            return p;
        }

        // An existing point of the sketch at (x, y), or a new one (the host snaps to points).
        internal SketchPoint PointAt(Sketch s, double x, double y)
        {
            var p = s.Points.FirstOrDefault(q => Math.Abs(q.PX - x) < 1e-9 && Math.Abs(q.PY - y) < 1e-9);
            return p ?? s.NewPoint(x, y);
        }

        // Deletes the selected features (and the attributes that are their sub-features) or the
        // selected sketch entities.
        public void EditDelete()
        {
            foreach (var o in SelMgr.Items.Select(i => i.Obj).ToList())
            {
                if (o is Feature f) DeleteFeature(f);
                else if (o is SketchSegment seg && seg.Owner != null) seg.Owner.Segments.Remove(seg);
                else if (o is SketchPoint p && p.Owner != null) p.Owner.Points.Remove(p);
                else if (o is DisplayDimension dd && dd.Dim != null && dd.Dim.OwnerFeature != null) dd.Dim.OwnerFeature.Dims.Remove(dd);
            }
            SelMgr.Clear();
            Rebuild();
        }

        public bool EditRebuild3()
        {
            if (ActiveSketch != null) ActiveSketch.Solve();
            Rebuild();
            return true;
        }

        public void EditSketch()
        {
            var s = SelMgr.Items.Select(i => i.Obj).OfType<Sketch>().FirstOrDefault();
            if (s == null && LastAdded is Sketch ls) s = ls;
            if (s != null) { ActiveSketch = s; NotifyChanged(); }
        }

        public bool EditSuppress2()
        {
            var feats = SelMgr.Items.Select(i => i.Obj).OfType<Feature>().ToList();
            if (feats.Count == 0) return false;
            foreach (var f in feats) SetSuppressed(f, true);
            Rebuild();
            return true;
        }

        public bool EditUnsuppress2()
        {
            var feats = SelMgr.Items.Select(i => i.Obj).OfType<Feature>().ToList();
            if (feats.Count == 0) return false;
            foreach (var f in feats) SetSuppressed(f, false);
            Rebuild();
            return true;
        }

        private void SetSuppressed(Feature f, bool state)
        {
            f.Suppressed = state;
            foreach (var sub in f.SubFeatures) sub.Suppressed = state;
        }

        public Feature FeatureByName(string Name) { return FindFeature(Name); }

        public Feature FirstFeature() { return Features.Count > 0 ? Features[0] : null; }

        public Sketch GetActiveSketch2() { return ActiveSketch; }

        /// <summary>
        /// Always the single name "Default" here, whereas the host lists the document's actual
        /// configurations.
        /// </summary>
        public object GetConfigurationNames() { return new[] { "Default" }; }

        // Starts a sketch on the selected plane or planar face (the Front Plane when none is
        // selected), or opens a selected sketch; when a sketch is open, closes it.
        public void InsertSketch2(bool UpdateEditRebuild)
        {
            if (ActiveSketch != null)
            {
                var closing = ActiveSketch;
                closing.Solve();
                ActiveSketch = null;
                LastAdded = closing;
                if (UpdateEditRebuild) Rebuild();
                NotifyChanged();
                return;
            }
            var selected = SelMgr.Items.Select(i => i.Obj).ToList();
            var existing = selected.OfType<Sketch>().FirstOrDefault();
            if (existing != null) { ActiveSketch = existing; NotifyChanged(); return; }
            Entity support = selected.OfType<RefPlane>().Cast<Entity>().FirstOrDefault()
                ?? selected.OfType<Face2>().FirstOrDefault(f => f.Planar);
            if (support == null) support = Features.OfType<RefPlane>().FirstOrDefault();
            var sk = new Sketch { PlaneEntity = support };
            if (support is RefPlane rp)
            {
                sk.SketchToModel = rp.PlaneToModel();
                sk.ParentFeatures.Add(rp);
            }
            else if (support is Face2 face)
            {
                sk.SketchToModel = FrameOnPlane(face.N, face.C);
                if (face.OwnerFeature != null) sk.ParentFeatures.Add(face.OwnerFeature);
            }
            AddFeature(sk, NextName("Sketch"));
            ActiveSketch = sk;
            SelMgr.Clear();
            NotifyChanged();
        }

        // A sketch frame on the plane through point c with normal n: origin is the model origin
        // projected onto the plane.
        internal static MathTransform FrameOnPlane(double[] n, double[] c)
        {
            n = Num.Unit(n);
            var o = Num.Sub(new double[] { 0, 0, 0 }, Num.Mul(n, Num.Dot(Num.Sub(new double[] { 0, 0, 0 }, c), n)));
            double[] refAxis = Math.Abs(n[1]) < 0.9 ? new double[] { 0, 1, 0 } : new double[] { 0, 0, 1 };
            var x = Num.Unit(Num.Cross(refAxis, n));
            var y = Num.Cross(n, x);
            return MathTransform.FromFrame(o, x, y, n);
        }

        /// <summary>
        /// Lock and UnLock do nothing here; in the host they block and then restore user input to
        /// the document.
        /// </summary>
        public void Lock() { }
        public void UnLock() { }

        // Selects the faces that the ray hits: RayParams = start (0-2), direction (3-5), radius (6).
        public bool MultiSelectByRay(object RayParams, int SelType, bool Append)
        {
            var hits = RayHits(RayParams, SelType);
            if (hits.Count == 0) return false;
            bool first = true;
            foreach (var h in hits)
            {
                SelMgr.Add(h.Item1, Append || !first, 0, h.Item2);
                first = false;
            }
            return true;
        }

        public bool SelectByRay(object RayParams, int SelType)
        {
            var hits = RayHits(RayParams, SelType);
            if (hits.Count == 0) return false;
            return SelMgr.Add(hits[0].Item1, false, 0, hits[0].Item2);
        }

        internal List<Tuple<Entity, double[]>> RayHits(object rayParams, int selType)
        {
            var r = Num.ToDoubles(rayParams, 7);
            var p = new[] { r[0], r[1], r[2] };
            var d = Num.Unit(new[] { r[3], r[4], r[5] });
            double tol = Math.Max(r[6], 1e-7);
            var found = new List<Tuple<double, Entity, double[]>>();
            // Only faces are searched, for swSelFACES or 0; any other SelType finds nothing, so
            // the ray calls return False where the host could pick edges or vertices.
            if (selType == (int)swSelectType_e.swSelFACES || selType == 0)
            {
                foreach (var f in AllFaces())
                {
                    double t; double[] q;
                    if (Geometry3.RayFace(p, d, f, tol, out t, out q)) found.Add(Tuple.Create(t, (Entity)f, q));
                }
            }
            return found.OrderBy(x => x.Item1).Select(x => Tuple.Create(x.Item2, x.Item3)).ToList();
        }

        // The dimension "D1@Sketch1@Part1" (the title part is not compared).
        public Dimension Parameter(string Name)
        {
            if (string.IsNullOrEmpty(Name)) return null;
            var parts = Name.Split('@');
            if (parts.Length < 2) return null;
            var f = FindFeature(parts[1]);
            if (f == null) return null;
            var dd = f.Dims.FirstOrDefault(x => string.Equals(x.Dim.DimName, parts[0], StringComparison.OrdinalIgnoreCase));
            return dd == null ? null : dd.Dim;
        }

        /// <summary>
        /// SetAddToDB and SetDisplayWhenAdded are ignored: PointAt snaps to existing points
        /// whatever the setting, whereas the host adds entities straight to the database, without
        /// snapping, when SetAddToDB is True.
        /// </summary>
        public void SetAddToDB(bool SetVal) { }
        public void SetDisplayWhenAdded(bool SetVal) { }
        /// <summary>
        /// ShowNamedView2 and ViewZoomtofit2 leave the view unchanged here, whereas the host
        /// reorients or zooms the view.
        /// </summary>
        public void ShowNamedView2(string VName, int ViewId) { }
        public void ViewZoomtofit2() { }

        // "sgFIXED" fixes the selected points (or a selected segment's end points);
        // "sgCOINCIDENT" makes the second selected point follow the first; other relations are kept
        // by construction (SketchRectangle's lines stay horizontal and vertical).
        public void SketchAddConstraints(string IdStr)
        {
            var s = ActiveSketch;
            var sel = SelMgr.Items.Select(i => i.Obj).ToList();
            if (string.Equals(IdStr, "sgFIXED", StringComparison.OrdinalIgnoreCase))
            {
                foreach (var o in sel)
                {
                    if (o is SketchPoint p) p.Fixed = true;
                    else if (o is SketchSegment seg)
                    {
                        if (seg.Start != null) seg.Start.Fixed = true;
                        if (seg.End != null) seg.End.Fixed = true;
                        if (seg.Center != null) seg.Center.Fixed = true;
                    }
                }
            }
            else if (string.Equals(IdStr, "sgCOINCIDENT", StringComparison.OrdinalIgnoreCase))
            {
                var pts = sel.OfType<SketchPoint>().ToList();
                if (pts.Count >= 2 && pts[0].Owner != null)
                {
                    for (int i = 1; i < pts.Count; i++)
                    {
                        pts[i].PX = pts[0].PX; pts[i].PY = pts[0].PY;
                        pts[0].Owner.Coincident.Add(Tuple.Create(pts[0], pts[i]));
                    }
                }
            }
            NotifyChanged();
        }

        // Moves the selected sketch (its coordinate system) by (EndX - StartX, EndY - StartY) in
        // its own plane; its points keep their sketch coordinates.
        public void SketchModifyTranslate(double StartX, double StartY, double EndX, double EndY)
        {
            var s = SelMgr.Items.Select(i => i.Obj).OfType<Sketch>().FirstOrDefault() ?? ActiveSketch;
            if (s == null) return;
            var shift = s.SketchToModel.ApplyVector(new[] { EndX - StartX, EndY - StartY, 0.0 });
            var a = s.SketchToModel.A;
            a[9] += shift[0]; a[10] += shift[1]; a[11] += shift[2];
            Rebuild();
        }

        // A corner rectangle in the open sketch: Line1 (x1,y1)-(x2,y1), Line2 (x2,y1)-(x2,y2),
        // Line3 (x2,y2)-(x1,y2), Line4 (x1,y2)-(x1,y1); the corners are points in that order.
        public object SketchRectangle(double Val1, double Val2, double Z1, double Val3, double Val4, double Z2, bool UseDim)
        {
            var s = ActiveSketch;
            if (s == null) return null;
            return MakeRectangle(s, new[] { Val1, Val2 }, new[] { Val3, Val2 }, new[] { Val3, Val4 }, new[] { Val1, Val4 });
        }

        internal object MakeRectangle(Sketch s, double[] c0, double[] c1, double[] c2, double[] c3)
        {
            var rect = new SketchRect();
            var cs = new[] { c0, c1, c2, c3 };
            for (int i = 0; i < 4; i++) rect.Corners[i] = PointAt(s, cs[i][0], cs[i][1]);
            for (int i = 0; i < 4; i++)
            {
                var seg = s.NewLine(rect.Corners[i], rect.Corners[(i + 1) % 4]);
                seg.Rect = rect;
                rect.Lines[i] = seg;
            }
            NotifyChanged();
            return rect.Lines.Cast<object>().ToArray();
        }

        // ---- internals ----

        internal IEnumerable<Feature> AllFeatures() { return Features; }

        internal Feature FindFeature(string name)
        {
            if (string.IsNullOrEmpty(name)) return null;
            return Features.FirstOrDefault(f => string.Equals(f.FeatName, name, StringComparison.OrdinalIgnoreCase));
        }

        internal string NextName(string prefix)
        {
            int n = 0;
            foreach (var f in Features)
            {
                if (f.FeatName.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                {
                    int k;
                    if (int.TryParse(f.FeatName.Substring(prefix.Length), out k)) n = Math.Max(n, k);
                }
            }
            return prefix + (n + 1);
        }

        internal void AddFeature(Feature f, string name)
        {
            f.Doc = this;
            f.FeatName = name;
            f.Id = ++FeatureIdCounter;
            Features.Add(f);
            LastAdded = f;
            NotifyChanged();
        }

        internal void DeleteFeature(Feature f)
        {
            foreach (var sub in f.SubFeatures.OfType<Attribute>().ToList()) DeleteFeature(sub);
            Features.Remove(f);
            if (f.Owner != null) f.Owner.SubFeatures.Remove(f);
            foreach (var other in Features)
            {
                other.ParentFeatures.Remove(f);
                if (other.Owner == f) other.Owner = null;
            }
            SelMgr.Remove(f);
            if (LastAdded == f) LastAdded = Features.LastOrDefault();
            if (ActiveSketch == f) ActiveSketch = null;
            NotifyChanged();
        }

        internal IEnumerable<Face2> AllFaces()
        {
            EnsureBuilt();
            return Features.Where(f => !f.Suppressed).SelectMany(f => f.Faces);
        }

        internal IEnumerable<Edge> AllEdges()
        {
            return AllFaces().SelectMany(f => f.CurrentEdges()).Distinct();
        }

        internal void EnsureBuilt()
        {
            if (!Built) Rebuild();
        }

        // Recomputes sketches, the block body (from the extrusions) and the cut faces.
        internal void Rebuild()
        {
            Built = true;
            foreach (var s in Features.OfType<Sketch>()) s.Solve();
            BlockBuilder.Build(this);
            NotifyChanged();
        }

        internal DisplayDimension AddDim(bool horizontal)
        {
            var sel = SelMgr.Items.Select(i => i.Obj).ToList();
            var s = ActiveSketch;
            Dimension d = null;
            var segs = sel.OfType<SketchSegment>().ToList();
            var pts = sel.OfType<SketchPoint>().ToList();
            if (segs.Count == 1 && segs[0].Kind == 0 && pts.Count == 0 && sel.OfType<Edge>().Count() == 1)
            {
                // a model edge and a parallel sketch line: their distance in the sketch plane
                // (none when they are colinear)
                var seg = segs[0];
                s = s ?? seg.Owner;
                var e = sel.OfType<Edge>().First();
                var toSketch = seg.Owner.SketchToModel.Inverse();
                var a = toSketch.ApplyPoint(e.S); var b = toSketch.ApplyPoint(e.E);
                var edgeLine = new SketchSegment { Start = new SketchPoint { PX = a[0], PY = a[1] }, End = new SketchPoint { PX = b[0], PY = b[1] } };
                double dist = Geometry3.PointLineDistance(seg.Start, edgeLine);
                if (dist < 1e-9) return null;
                d = new Dimension { Kind = DimKind.Other, Seg = seg, Value = dist };
            }
            else if (segs.Count == 1 && pts.Count == 0)
            {
                var seg = segs[0];
                s = s ?? seg.Owner;
                if (seg.Kind == 1) d = new Dimension { Kind = DimKind.Diameter, Seg = seg, Value = 2 * seg.Radius };
                else if (seg.Kind == 0)
                {
                    if (horizontal)
                        d = new Dimension { Kind = DimKind.PointDistance, P1 = seg.Start, P2 = seg.End, Horizontal = true, Value = Math.Abs(seg.End.PX - seg.Start.PX) };
                    else
                        d = new Dimension { Kind = DimKind.LineLength, Seg = seg, Value = seg.Length() };
                }
            }
            else if (pts.Count == 2)
            {
                s = s ?? pts[0].Owner;
                double dx = pts[1].PX - pts[0].PX, dy = pts[1].PY - pts[0].PY;
                d = new Dimension { Kind = DimKind.PointDistance, P1 = pts[0], P2 = pts[1], Horizontal = horizontal, Value = horizontal ? Math.Abs(dx) : Math.Sqrt(dx * dx + dy * dy) };
            }
            else if (pts.Count == 1 && segs.Count == 1 && segs[0].Kind == 0)
            {
                s = s ?? pts[0].Owner;
                var seg = segs[0];
                d = new Dimension { Kind = DimKind.PointLine, P1 = pts[0], Seg = seg, Value = Geometry3.PointLineDistance(pts[0], seg) };
            }
            else if (segs.Count == 2 && segs.All(x => x.Kind == 0))
            {
                // two parallel lines: distance from the first line to the second's start point
                s = s ?? segs[0].Owner;
                d = new Dimension { Kind = DimKind.PointLine, P1 = segs[1].Start, Seg = segs[0], Value = Geometry3.PointLineDistance(segs[1].Start, segs[0]) };
            }
            if (d == null || s == null) return null;
            d.Doc = this;
            d.OwnerFeature = s;
            d.DimName = NextDimName(s);
            var disp = new DisplayDimension { Dim = d };
            d.Display = disp;
            s.Dims.Add(disp);
            NotifyChanged();
            return disp;
        }

        internal static string NextDimName(Feature f)
        {
            int n = 0;
            foreach (var dd in f.Dims)
            {
                int k;
                var nm = dd.Dim.DimName;
                if (nm.StartsWith("D") && int.TryParse(nm.Substring(1), out k)) n = Math.Max(n, k);
            }
            return "D" + (n + 1);
        }

        internal DisplayDimension AddFeatureDim(Feature f, double value, DimKind kind)
        {
            var d = new Dimension { Doc = this, OwnerFeature = f, DimName = NextDimName(f), Value = value, Kind = kind };
            var dd = new DisplayDimension { Dim = d };
            d.Display = dd;
            f.Dims.Add(dd);
            return dd;
        }

        internal void NotifyChanged()
        {
            if (App != null && App.FrameWindow != null && !App.FrameWindow.IsDisposed) App.FrameWindow.ModelChanged(this);
        }

        internal void AddDefaultPlanes()
        {
            var front = new RefPlane { XDir = new double[] { 1, 0, 0 }, YDir = new double[] { 0, 1, 0 }, NormalDir = new double[] { 0, 0, 1 } };
            var top = new RefPlane { XDir = new double[] { 1, 0, 0 }, YDir = new double[] { 0, 0, -1 }, NormalDir = new double[] { 0, 1, 0 } };
            var right = new RefPlane { XDir = new double[] { 0, 0, -1 }, YDir = new double[] { 0, 1, 0 }, NormalDir = new double[] { 1, 0, 0 } };
            AddFeature(front, "Front Plane");
            AddFeature(top, "Top Plane");
            AddFeature(right, "Right Plane");
            LastAdded = null;
        }

        public override string ToString() { return Title; }
    }

    public class PartDoc : ModelDoc2, IPartDoc
    {
        internal PartDoc(SldWorks app, string title) : base(app, title, (int)swDocumentTypes_e.swDocPART) { }

        public event DPartDocEvents_NewSelectionNotifyEventHandler NewSelectionNotify;

        internal void RaiseNewSelectionNotify()
        {
            var h = NewSelectionNotify;
            if (h != null) h();
        }

        public Feature FeatureById(int FeatureId)
        {
            return Features.FirstOrDefault(f => f.Id == FeatureId);
        }
    }

    public class DrawingDoc : ModelDoc2
    {
        internal DrawingDoc(SldWorks app, string title) : base(app, title, (int)swDocumentTypes_e.swDocDRAWING) { }

        /// <summary>
        /// Only reports whether a view of that name exists; unlike the host, it makes no view
        /// active.
        /// </summary>
        public bool ActivateView(string ViewName)
        {
            var v = Views.FirstOrDefault(x => string.Equals(x.ViewName, ViewName, StringComparison.OrdinalIgnoreCase));
            return v != null;
        }

        // The first view is the sheet, as in the real API; the drawing views follow it.
        public View GetFirstView() { return Views.Count > 0 ? Views[0] : null; }
    }

    public class ModelDocExtension
    {
        internal ModelDoc2 Doc;

        public Feature GetLastFeatureAdded() { return Doc.LastAdded; }

        /// <summary>
        /// Always False here; the host reports whether the document was saved by a newer version.
        /// </summary>
        public bool IsFutureVersion() { return false; }

        // Selects by name ("Front Plane", "Sketch1", "Point1" or "Point1@Sketch1", "Line2",
        // "D1@Sketch1") or, for FACE / EDGE / VERTEX with an empty name, by the point (X, Y, Z).
        public bool SelectByID2(string Name, string Type, double X, double Y, double Z, bool Append, int Mark, object Callout, int SelectOption)
        {
            // Callout and SelectOption are ignored; only Append and Mark are passed on to the
            // selection.
            var obj = Doc.Resolve(Name ?? "", (Type ?? "").ToUpperInvariant(), X, Y, Z);
            if (obj == null) return false;
            return Doc.SelMgr.Add(obj, Append, Mark, new[] { X, Y, Z });
        }

        // Document properties (swUserPreferenceIntegerValue_e); a new part has the host's mm
        // template: unit mm (swUnitsLinear 47 = swMM), 2 decimals (49), dimension precision 2 (24).
        internal Dictionary<int, int> IntegerPrefs = new Dictionary<int, int> { { 47, 0 }, { 49, 2 }, { 24, 2 } };

        public int GetUserPreferenceInteger(int UserPreferenceValue, int UserPreferenceOption)
        {
            int v;
            // UserPreferenceOption is ignored, and a preference never set gives 0 rather than a
            // document setting.
            return IntegerPrefs.TryGetValue(UserPreferenceValue, out v) ? v : 0;
        }

        public bool SetUserPreferenceInteger(int UserPreferenceValue, int UserPreferenceOption, int Value) { IntegerPrefs[UserPreferenceValue] = Value; return true; }

        /// <summary>
        /// Undo recording is not kept here: the Finish calls only return True, and Start does
        /// nothing.
        /// </summary>
        public bool FinishRecordingUndoObject(string Title) { return true; }
        public bool FinishRecordingUndoObject2(string Title, bool Hidden) { return true; }
        public void StartRecordingUndoObject() { }
    }

    public interface IFeatureManager
    {
        Feature FeatureCut(bool Sd, bool Flip, bool Dir, int T1, int T2, double D1, double D2, bool Dchk1, bool Dchk2, bool Ddir1, bool Ddir2, double Dang1, double Dang2, bool OffsetReverse1, bool OffsetReverse2, bool TranslateSurface1, bool TranslateSurface2, bool NormalCut, bool UseFeatScope, bool UseAutoSelect);
    }

    public class FeatureManager : IFeatureManager
    {
        internal ModelDoc2 Doc;

        public bool EnableFeatureTree { get; set; } = true;
        public bool EnableFeatureTreeWindow { get; set; } = true;

        // The sketch to extrude: a selected sketch, the sketch of selected segments, or the open sketch.
        internal Sketch ProfileFromSelection()
        {
            var sel = Doc.SelMgr.Items.Select(i => i.Obj).ToList();
            var s = sel.OfType<Sketch>().FirstOrDefault()
                ?? sel.OfType<SketchSegment>().Select(x => x.Owner).FirstOrDefault()
                ?? sel.OfType<SketchPoint>().Select(x => x.Owner).FirstOrDefault()
                ?? Doc.ActiveSketch;
            if (s != null && Doc.ActiveSketch == s) { s.Solve(); Doc.ActiveSketch = null; }
            return s;
        }

        // A boss extrusion "Boss-ExtrudeN" of the selected sketch: depth D1 (dimension "D1"),
        // along the sketch normal, reversed when Dir is True; both ways (D2) when Sd is False.
        public Feature FeatureExtrusion2(bool Sd, bool Flip, bool Dir, int T1, int T2, double D1, double D2, bool Dchk1, bool Dchk2, bool Ddir1, bool Ddir2, double Dang1, double Dang2, bool OffsetReverse1, bool OffsetReverse2, bool TranslateSurface1, bool TranslateSurface2, bool Merge, bool UseFeatScope, bool UseAutoSelect, int T0, double StartOffset, bool FlipStartOffset)
        {
            var s = ProfileFromSelection();
            if (s == null || s.Segments.Count == 0) return null;
            var f = new Feature { TypeName = "Extrusion", Profile = s, FlipDirection = Dir, SingleDirection = Sd, EndCondition = T1 };
            Doc.AddFeature(f, Doc.NextName("Boss-Extrude"));
            Doc.AddFeatureDim(f, D1, DimKind.Depth);
            if (!Sd) Doc.AddFeatureDim(f, D2, DimKind.Depth);
            Attach(f, s);
            Doc.SelMgr.Clear();
            Doc.Rebuild();
            return f;
        }

        // A cut "Cut-ExtrudeN" of the selected sketch: blind D1 (T1 = 0) or through the block.
        public Feature FeatureCut(bool Sd, bool Flip, bool Dir, int T1, int T2, double D1, double D2, bool Dchk1, bool Dchk2, bool Ddir1, bool Ddir2, double Dang1, double Dang2, bool OffsetReverse1, bool OffsetReverse2, bool TranslateSurface1, bool TranslateSurface2, bool NormalCut, bool UseFeatScope, bool UseAutoSelect)
        {
            var s = ProfileFromSelection();
            if (s == null || s.Segments.Count == 0) return null;
            var f = new Feature { TypeName = "Cut", IsCut = true, Profile = s, FlipDirection = Dir, SingleDirection = Sd, EndCondition = T1 };
            Doc.AddFeature(f, Doc.NextName("Cut-Extrude"));
            Doc.AddFeatureDim(f, D1, DimKind.Depth);
            if (!Sd) Doc.AddFeatureDim(f, D2, DimKind.Depth);
            Attach(f, s);
            Doc.SelMgr.Clear();
            Doc.Rebuild();
            return f;
        }

        private static void Attach(Feature f, Sketch s)
        {
            if (s.Owner == null) { s.Owner = f; f.SubFeatures.Add(s); }
            f.ParentFeatures.Add(s);
        }

        // A chamfer "ChamferN" on the selected edges: D1 the width, on the edge's second face
        // (GetTwoAdjacentFaces2), D2 the angle (radians) or the other distance, on the first.
        // Its face is the bevel along each edge.
        public Feature InsertFeatureChamfer(int Options, int ChamferType, double Width, double Angle, double OtherDist, double VertexChamDist1, double VertexChamDist2, double VertexChamDist3)
        {
            var edges = Doc.SelMgr.Items.Select(i => i.Obj).OfType<Edge>().ToList();
            if (edges.Count == 0) return null;
            var f = new Feature { TypeName = "Chamfer", ChamferType = ChamferType };
            f.ChamferEdges.AddRange(edges.Select(e => new[] { Num.Copy3(e.S), Num.Copy3(e.E), Num.Copy3(e.F1.N), Num.Copy3(e.F2.N) }));
            Doc.AddFeature(f, Doc.NextName("Chamfer"));
            Doc.AddFeatureDim(f, Width, DimKind.Depth);
            if (ChamferType == (int)swChamferType_e.swChamferAngleDistance) Doc.AddFeatureDim(f, Angle, DimKind.Angle);
            else Doc.AddFeatureDim(f, OtherDist, DimKind.Depth);
            foreach (var e in edges)
            {
                if (e.F1 != null && e.F1.OwnerFeature != null && !f.ParentFeatures.Contains(e.F1.OwnerFeature)) f.ParentFeatures.Add(e.F1.OwnerFeature);
            }
            Doc.SelMgr.Clear();
            Doc.Rebuild();
            return f;
        }

        // A reference plane "PlaneN" from the selections in order, with swRefPlaneReferenceConstraints_e
        // 1 parallel, 2 perpendicular, 4 coincident, 8 distance.
        public object InsertRefPlane(int FirstConstraint, double FirstConstraintAngleOrDistance, int SecondConstraint, double SecondConstraintAngleOrDistance, int ThirdConstraint, double ThirdConstraintAngleOrDistance)
        {
            var sel = Doc.SelMgr.Items.Select(i => i.Obj).ToList();
            var cons = new[] { FirstConstraint, SecondConstraint, ThirdConstraint };
            var vals = new[] { FirstConstraintAngleOrDistance, SecondConstraintAngleOrDistance, ThirdConstraintAngleOrDistance };
            double[] normal = null, origin = null;
            for (int i = 0; i < Math.Min(3, sel.Count); i++)
            {
                var o = sel[i]; int c = cons[i]; double v = vals[i];
                if (o is Edge e)
                {
                    var dir = Num.Unit(Num.Sub(e.E, e.S));
                    if ((c & 2) != 0) normal = dir;
                    if ((c & 4) != 0 && origin == null) origin = Num.Copy3(e.S);
                }
                else if (o is Vertex vx) { if (origin == null || (c & 4) != 0) origin = Num.Copy3(vx.P); }
                else if (o is SketchPoint sp) { origin = sp.ModelPoint(); }
                else if (o is Face2 fc && fc.Planar)
                {
                    if (normal == null) normal = Num.Copy3(fc.N);
                    origin = (c & 8) != 0 ? Num.Add(fc.C, Num.Mul(fc.N, v)) : (origin ?? Num.Copy3(fc.C));
                }
                else if (o is RefPlane rp)
                {
                    if (normal == null) normal = Num.Copy3(rp.NormalDir);
                    origin = (c & 8) != 0 ? Num.Add(rp.Origin, Num.Mul(rp.NormalDir, v)) : (origin ?? Num.Copy3(rp.Origin));
                }
            }
            if (normal == null || origin == null) return null;
            var frame = ModelDoc2.FrameOnPlane(normal, origin);
            var a = frame.A;
            var plane = new RefPlane
            {
                Origin = Num.Copy3(origin),
                XDir = new[] { a[0], a[1], a[2] },
                YDir = new[] { a[3], a[4], a[5] },
                NormalDir = Num.Unit(normal)
            };
            Doc.AddFeature(plane, Doc.NextName("Plane"));
            Doc.SelMgr.Clear();
            return plane;
        }

        /// <summary>
        /// Type is ignored, and only feature names are compared, whereas the host checks names of
        /// the given kind.
        /// </summary>
        public bool IsNameUsed(int Type, string Name) { return Doc.FindFeature(Name) != null; }
    }

    /// <summary>
    /// Empty here: there is no Mark, View or Callout as on the host's SelectData, so
    /// CreateSelectData gives an object with nothing to set.
    /// </summary>
    public class SelectData
    {
    }

    // The selection: 1-based indices as in the API.
    public class SelectionMgr
    {
        internal ModelDoc2 Doc;
        internal List<SelItem> Items = new List<SelItem>();

        internal class SelItem
        {
            public object Obj;
            public int Type;
            public int Mark;
            public double[] Point;
        }

        internal static int TypeOf(object o)
        {
            if (o is Entity e) return e.GetType();
            if (o is SketchPoint) return (int)swSelectType_e.swSelSKETCHPOINTS;
            if (o is SketchSegment) return (int)swSelectType_e.swSelSKETCHSEGS;
            if (o is DisplayDimension) return (int)swSelectType_e.swSelDIMENSIONS;
            if (o is Annotation) return (int)swSelectType_e.swSelNOTES;
            if (o is View) return (int)swSelectType_e.swSelDRAWINGVIEWS;
            return 0;
        }

        internal bool Add(object obj, bool append, int mark, double[] point)
        {
            if (obj == null) return false;
            if (!append) Items.Clear();
            var existing = Items.FirstOrDefault(i => ReferenceEquals(i.Obj, obj));
            if (existing != null) { existing.Mark = mark; if (point != null) existing.Point = point; }
            else Items.Add(new SelItem { Obj = obj, Type = TypeOf(obj), Mark = mark, Point = point ?? DefaultPoint(obj) });
            Doc.NotifyChanged();
            return true;
        }

        internal static double[] DefaultPoint(object obj)
        {
            if (obj is Face2 f) return f.Centre();
            if (obj is Edge e) return Num.Mul(Num.Add(e.S, e.E), 0.5);
            if (obj is Vertex v) return Num.Copy3(v.P);
            if (obj is SketchPoint p && p.Owner != null) return p.ModelPoint();
            if (obj is RefPlane rp) return Num.Copy3(rp.Origin);
            return new double[] { 0, 0, 0 };
        }

        internal bool Remove(object obj)
        {
            int n = Items.RemoveAll(i => ReferenceEquals(i.Obj, obj));
            if (n > 0) Doc.NotifyChanged();
            return n > 0;
        }

        internal void Clear()
        {
            if (Items.Count == 0) return;
            Items.Clear();
            Doc.NotifyChanged();
        }

        private SelItem At(int index) { return index >= 1 && index <= Items.Count ? Items[index - 1] : null; }

        public int GetSelectedObjectCount() { return Items.Count; }

        public int GetSelectedObjectType2(int Index) { var i = At(Index); return i == null ? 0 : i.Type; }

        public object GetSelectedObject5(int Index) { var i = At(Index); return i == null ? null : i.Obj; }

        public object GetSelectionPoint(int Index) { var i = At(Index); return i == null ? null : Num.Copy3(i.Point); }

        // Deselects the item(s) at the 1-based index or indices; returns how many were removed.
        public int DeSelect(object AtIndex)
        {
            var idx = Num.ToDoubles(AtIndex).Select(d => (int)d).Where(i => i >= 1 && i <= Items.Count).Distinct().OrderByDescending(i => i).ToList();
            foreach (var i in idx) Items.RemoveAt(i - 1);
            if (idx.Count > 0) Doc.NotifyChanged();
            return idx.Count;
        }

        public SelectData CreateSelectData() { return new SelectData(); }
    }

    public class ModelView
    {
        internal ModelDoc2 Doc;

        private bool enableGraphicsUpdate = true;

        // While False the graphics window is not redrawn; setting True redraws it.
        public bool EnableGraphicsUpdate
        {
            get { return enableGraphicsUpdate; }
            set { enableGraphicsUpdate = value; if (value) Doc.NotifyChanged(); }
        }
        public bool SuppressWaitCursorDuringRedraw { get; set; }

        // The document window's state (swWindowState_e); kept as a value, the graphics window is
        // the application's Frame.
        public int FrameState { get; set; }

        // The graphics area's box on the screen: left, top, right, bottom (pixels).
        public object GetVisibleBox()
        {
            if (Doc.App == null) return new[] { 0, 0, 0, 0 };
            return Doc.App.Frame().GraphicsScreenBox();
        }
    }

    public class SketchManager
    {
        internal ModelDoc2 Doc;

        // A rectangle through three corners (sketch coordinates): p1, p2, p3, and p1 + (p3 - p2).
        public object Create3PointCornerRectangle(double X1, double Y1, double Z1, double X2, double Y2, double Z2, double X3, double Y3, double Z3)
        {
            var s = Doc.ActiveSketch;
            if (s == null) return null;
            return Doc.MakeRectangle(s, new[] { X1, Y1 }, new[] { X2, Y2 }, new[] { X3, Y3 }, new[] { X1 + X3 - X2, Y1 + Y3 - Y2 });
        }

        // Rounds the corner between the two selected lines (or at the selected point) with an arc.
        public bool CreateFillet(double Radius, int ConstrainedCorners)
        {
            var s = Doc.ActiveSketch;
            if (s == null || Radius <= 0) return false;
            var sel = Doc.SelMgr.Items.Select(i => i.Obj).ToList();
            SketchPoint corner = sel.OfType<SketchPoint>().FirstOrDefault();
            var lines = sel.OfType<SketchSegment>().Where(x => x.Kind == 0).ToList();
            if (corner == null && lines.Count == 2)
            {
                var ends = new[] { lines[0].Start, lines[0].End };
                corner = ends.FirstOrDefault(p => p == lines[1].Start || p == lines[1].End);
            }
            if (corner == null) return false;
            var c = s.NewPoint(corner.PX, corner.PY);
            var arc = new SketchSegment { Owner = s, Kind = 1, Center = c, Radius = Radius, SName = "Arc" + (++s.ArcCounter) };
            s.Segments.Add(arc);
            Doc.NotifyChanged();
            return true;
        }
    }
}
