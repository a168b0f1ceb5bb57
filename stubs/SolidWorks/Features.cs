// Stand-in for the SolidWorks API (the CAD host), written for this project.
// Entities and features of the in-memory part: Entity (faces, edges, vertices and features are
// entities), Feature and its kinds (RefPlane, Sketch = "ProfileFeature", Attribute), sketch
// points and segments, dimensions, attributes and their parameters.
// A feature's GetSpecificFeature2 returns the feature object itself for planes, sketches and
// attributes (so a Sketch or a RefPlane can also be cast to Feature and Entity, as COM allows).
using System;
using System.Collections.Generic;
using System.Linq;
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    public class Entity
    {
        internal ModelDoc2 Doc;

        // Selection type as swSelectType_e (hides object.GetType so VB's entity.GetType gives it).
        public new virtual int GetType() { return (int)swSelectType_e.swSelNOTHING; }

        public virtual bool Select2(bool Append, int Mark)
        {
            if (Doc == null) return false;
            return Doc.SelMgr.Add(this, Append, Mark, null);
        }

        // The attribute instance of the given definition attached to this entity (WhichOne: 0-based).
        public object FindAttribute(object AttributeDef, int WhichOne)
        {
            if (Doc == null) return null;
            string defName = AttributeDef is AttributeDef d ? d.DefName : Convert.ToString(AttributeDef);
            var list = Doc.AllFeatures().OfType<Attribute>()
                .Where(a => a.OwnerEntity == this && string.Equals(a.Def.DefName, defName, StringComparison.OrdinalIgnoreCase))
                .ToList();
            return WhichOne >= 0 && WhichOne < list.Count ? list[WhichOne] : null;
        }

        internal virtual string Describe() { return base.GetType().Name; }
    }

    public interface IFeature
    {
        int GetID();
    }

    public class Feature : Entity, IFeature
    {
        internal string FeatName = "";
        internal string TypeName = "";
        internal int Id;
        internal Feature Owner;                       // the feature this one is a sub-feature of
        internal List<Feature> SubFeatures = new List<Feature>();
        internal List<Feature> ParentFeatures = new List<Feature>();
        internal List<DisplayDimension> Dims = new List<DisplayDimension>();
        internal List<Face2> Faces = new List<Face2>();
        internal bool Suppressed;
        internal double[] Material;
        internal int ErrorCode;
        // Extrusion / cut data
        internal Sketch Profile;
        internal bool FlipDirection;
        internal bool SingleDirection = true;
        internal int EndCondition;
        internal bool IsCut;
        // Chamfer data: per edge start, end and the two face normals; the type (swChamferType_e)
        internal List<double[][]> ChamferEdges = new List<double[][]>();
        internal int ChamferType;
        internal bool StaticFaces;                    // faces given by the XML file, not rebuilt
        internal Sketch AnchorSketch;                 // static faces follow this sketch's first point
        internal double[] AnchorAt;

        public Feature() { }

        public override int GetType() { return (int)swSelectType_e.swSelBODYFEATURES; }

        public int GetID() { return Id; }

        public string Name
        {
            get { return FeatName; }
            set { FeatName = value ?? ""; }
        }

        public string GetTypeName() { return TypeName; }
        public string GetTypeName2() { return TypeName; }

        public override bool Select2(bool Append, int Mark) { return base.Select2(Append, Mark); }

        public bool DeSelect() { return Doc != null && Doc.SelMgr.Remove(this); }

        public object GetChildren()
        {
            if (Doc == null) return null;
            var kids = Doc.Features.Where(f => f.ParentFeatures.Contains(this)).Cast<object>().ToArray();
            return kids.Length == 0 ? null : kids;
        }

        public object GetParents()
        {
            return ParentFeatures.Count == 0 ? null : ParentFeatures.Cast<object>().ToArray();
        }

        public virtual object GetDefinition() { return null; }

        public bool ModifyDefinition(object Definition, object TopDoc, object Component)
        {
            if (Doc != null) Doc.Rebuild();
            return true;
        }

        public int GetErrorCode2(ref bool IsWarning)
        {
            IsWarning = false;
            return ErrorCode;
        }

        public object GetFaces()
        {
            if (Doc != null) Doc.EnsureBuilt();
            if (Suppressed || Faces.Count == 0) return null;
            return Faces.Cast<object>().ToArray();
        }

        public DisplayDimension GetFirstDisplayDimension() { return Dims.Count > 0 ? Dims[0] : null; }

        public Feature GetFirstSubFeature() { return SubFeatures.Count > 0 ? SubFeatures[0] : null; }

        public Feature GetNextFeature()
        {
            if (Doc == null) return null;
            int i = Doc.Features.IndexOf(this);
            return i >= 0 && i + 1 < Doc.Features.Count ? Doc.Features[i + 1] : null;
        }

        public Feature GetNextSubFeature()
        {
            if (Owner == null) return null;
            int i = Owner.SubFeatures.IndexOf(this);
            return i >= 0 && i + 1 < Owner.SubFeatures.Count ? Owner.SubFeatures[i + 1] : null;
        }

        public Feature GetOwnerFeature() { return Owner; }

        // Planes, sketches and attributes answer themselves; other features have no specific object.
        public virtual object GetSpecificFeature2() { return this; }

        public object IsSuppressed2(int Config_opt, object Config_names)
        {
            return new bool[] { Suppressed };
        }

        // A dimension of this feature by its short name ("D1") or full name.
        public object Parameter(string Name)
        {
            if (Name == null) return null;
            string shortName = Name.Split('@')[0];
            var dd = Dims.FirstOrDefault(d => string.Equals(d.Dim.DimName, shortName, StringComparison.OrdinalIgnoreCase));
            return dd == null ? null : dd.Dim;
        }

        public bool SetMaterialPropertyValues2(object MaterialPropertyValues, int Config_opt, object Config_names)
        {
            Material = Num.ToDoubles(MaterialPropertyValues);
            return true;
        }

        // The feature's own colour (Nothing when it has none) and taking it off again.
        public object GetMaterialPropertyValues2(int Config_opt, object Config_names)
        {
            return Material == null || Material.Length == 0 ? null : (double[])Material.Clone();
        }

        public bool RemoveMaterialProperty2(int Config_opt, object Config_names)
        {
            Material = null;
            return true;
        }

        public object SetUIState(int StateType, bool Flag) { return null; }

        internal override string Describe() { return TypeName + " " + FeatName; }
        public override string ToString() { return FeatName; }
    }

    public interface IRefPlane
    {
        object GetRefPlaneParams();
    }

    // A reference plane. Its frame (origin, X and Y directions in the plane, normal) is in model
    // coordinates; the three default planes are Front (XY, normal +Z), Top (ZX, normal +Y) and
    // Right (YZ, normal +X).
    public class RefPlane : Feature, IRefPlane
    {
        internal double[] Origin = { 0, 0, 0 };
        internal double[] XDir = { 1, 0, 0 };
        internal double[] YDir = { 0, 1, 0 };
        internal double[] NormalDir = { 0, 0, 1 };

        public RefPlane() { TypeName = "RefPlane"; }

        public override int GetType() { return (int)swSelectType_e.swSelDATUMPLANES; }

        // As the API lays it out: origin (0-2), X direction (3-5), normal (6-8).
        public object GetRefPlaneParams()
        {
            return new[] { Origin[0], Origin[1], Origin[2], XDir[0], XDir[1], XDir[2], NormalDir[0], NormalDir[1], NormalDir[2] };
        }

        public override object GetDefinition() { return new RefPlaneFeatureData(); }

        internal MathTransform PlaneToModel() { return MathTransform.FromFrame(Origin, XDir, YDir, NormalDir); }
    }

    public class RefPlaneFeatureData
    {
        internal RefPlaneFeatureData() { }
        public bool AccessSelections(object TopDoc, object Component) { return true; }
    }

    // A sketch ("ProfileFeature"). Points and segments are in sketch coordinates (X, Y in the
    // sketch plane, Z = 0); SketchToModel maps them into the model.
    public class Sketch : Feature
    {
        internal Entity PlaneEntity;                  // RefPlane or planar Face2
        internal MathTransform SketchToModel = new MathTransform();
        internal List<SketchPoint> Points = new List<SketchPoint>();
        internal List<SketchSegment> Segments = new List<SketchSegment>();
        internal int PointCounter, LineCounter, ArcCounter;
        internal SketchRelationManager RelMgr;
        internal List<Tuple<SketchPoint, SketchPoint>> Coincident = new List<Tuple<SketchPoint, SketchPoint>>();

        public Sketch() { TypeName = "ProfileFeature"; RelMgr = new SketchRelationManager(this); }

        public override int GetType() { return (int)swSelectType_e.swSelSKETCHES; }

        // 0 when the sketch can be used by a feature (here: always, the counts say how far it is used).
        public int CheckFeatureUse(int Type, ref int Count, ref int Bits)
        {
            Count = Doc == null ? 0 : Doc.Features.Count(f => f.Profile == this);
            Bits = 0;
            return 0;
        }

        public object GetReferenceEntity(ref int EntityType)
        {
            EntityType = PlaneEntity == null ? 0 : PlaneEntity.GetType();
            return PlaneEntity;
        }

        public object GetSketchPoints()
        {
            return Points.Count == 0 ? null : Points.Cast<object>().ToArray();
        }

        public object GetSketchSegments()
        {
            return Segments.Count == 0 ? null : Segments.Cast<object>().ToArray();
        }

        public MathTransform ModelToSketchTransform
        {
            get { return SketchToModel.Inverse(); }
            set { SketchToModel = value.Inverse(); }
        }

        public SketchRelationManager RelationManager { get { return RelMgr; } }

        internal SketchPoint NewPoint(double x, double y)
        {
            var p = new SketchPoint { Owner = this, PX = x, PY = y, PName = "Point" + (++PointCounter) };
            Points.Add(p);
            return p;
        }

        internal SketchSegment NewLine(SketchPoint a, SketchPoint b)
        {
            var s = new SketchSegment { Owner = this, Kind = 0, Start = a, End = b, SName = "Line" + (++LineCounter) };
            Segments.Add(s);
            return s;
        }

        internal double[] ToModel(double x, double y) { return SketchToModel.ApplyPoint(new[] { x, y, 0.0 }); }

        // Re-derive the sketch geometry from its driving dimensions: a length dimension on a
        // horizontal or vertical line of a rectangle resizes the rectangle, keeping its fixed
        // corner (or its first corner) in place; a distance between two points moves the second
        // (unfixed) point along the line joining them.
        internal void Solve()
        {
            foreach (var dd in Dims)
            {
                var d = dd.Dim;
                if (d.Kind == DimKind.LineLength && d.Seg != null && d.Seg.Kind == 0)
                {
                    var seg = d.Seg;
                    var rect = seg.Rect;
                    if (rect != null) rect.SetSide(seg, d.Value);
                    else
                    {
                        double dx = seg.End.PX - seg.Start.PX, dy = seg.End.PY - seg.Start.PY;
                        double l = Math.Sqrt(dx * dx + dy * dy);
                        if (l < 1e-12) continue;
                        var moving = seg.End.Fixed && !seg.Start.Fixed ? seg.Start : seg.End;
                        var anchor = moving == seg.End ? seg.Start : seg.End;
                        double ux = (moving.PX - anchor.PX) / l, uy = (moving.PY - anchor.PY) / l;
                        moving.PX = anchor.PX + ux * d.Value;
                        moving.PY = anchor.PY + uy * d.Value;
                    }
                }
                else if (d.Kind == DimKind.PointDistance && d.P1 != null && d.P2 != null)
                {
                    var moving = d.P2.Fixed && !d.P1.Fixed ? d.P1 : d.P2;
                    var anchor = moving == d.P2 ? d.P1 : d.P2;
                    double dx = moving.PX - anchor.PX, dy = moving.PY - anchor.PY;
                    if (d.Horizontal) { double s = dx < 0 ? -1 : 1; moving.PX = anchor.PX + s * d.Value; }
                    else if (d.Vertical) { double s = dy < 0 ? -1 : 1; moving.PY = anchor.PY + s * d.Value; }
                    else
                    {
                        double l = Math.Sqrt(dx * dx + dy * dy);
                        if (l < 1e-12) { moving.PX = anchor.PX + d.Value; continue; }
                        moving.PX = anchor.PX + dx / l * d.Value;
                        moving.PY = anchor.PY + dy / l * d.Value;
                    }
                }
                else if (d.Kind == DimKind.PointLine && d.P1 != null && d.Seg != null && d.Seg.Start != null)
                {
                    // move the point (or, when it is fixed, the line) to the given distance
                    var a = d.Seg.Start; var b = d.Seg.End;
                    double lx = b.PX - a.PX, ly = b.PY - a.PY;
                    double l = Math.Sqrt(lx * lx + ly * ly);
                    if (l < 1e-12) continue;
                    double nx = -ly / l, ny = lx / l;
                    double cur = (d.P1.PX - a.PX) * nx + (d.P1.PY - a.PY) * ny;
                    double side = cur < 0 ? -1 : 1;
                    double delta = side * d.Value - cur;
                    if (!d.P1.Fixed) { d.P1.PX += nx * delta; d.P1.PY += ny * delta; }
                    else if (!a.Fixed && !b.Fixed) { a.PX -= nx * delta; a.PY -= ny * delta; b.PX -= nx * delta; b.PY -= ny * delta; }
                }
                else if (d.Kind == DimKind.Radius && d.Seg != null)
                {
                    d.Seg.Radius = d.Value;
                }
                else if (d.Kind == DimKind.Diameter && d.Seg != null)
                {
                    d.Seg.Radius = d.Value / 2;
                }
                Propagate();
            }
            Propagate();
        }

        internal void Propagate()
        {
            foreach (var c in Coincident)
            {
                if (c.Item2.Fixed && !c.Item1.Fixed) { c.Item1.PX = c.Item2.PX; c.Item1.PY = c.Item2.PY; }
                else { c.Item2.PX = c.Item1.PX; c.Item2.PY = c.Item1.PY; }
            }
        }

        // Bounding rectangle of the sketch in sketch coordinates (xmin, ymin, xmax, ymax).
        internal double[] Bounds()
        {
            var xs = new List<double>(); var ys = new List<double>();
            foreach (var s in Segments)
            {
                if (s.Kind == 1 && s.Center != null)
                {
                    xs.Add(s.Center.PX - s.Radius); xs.Add(s.Center.PX + s.Radius);
                    ys.Add(s.Center.PY - s.Radius); ys.Add(s.Center.PY + s.Radius);
                }
                else if (s.Start != null && s.End != null)
                {
                    xs.Add(s.Start.PX); xs.Add(s.End.PX); ys.Add(s.Start.PY); ys.Add(s.End.PY);
                }
            }
            if (xs.Count == 0) foreach (var p in Points) { xs.Add(p.PX); ys.Add(p.PY); }
            if (xs.Count == 0) return null;
            return new[] { xs.Min(), ys.Min(), xs.Max(), ys.Max() };
        }
    }

    // Four lines drawn by SketchRectangle / Create3PointCornerRectangle.
    internal class SketchRect
    {
        public SketchSegment[] Lines = new SketchSegment[4];
        public SketchPoint[] Corners = new SketchPoint[4];     // c0 -> c1 -> c2 -> c3

        // Set the length of a side: the opposite corners move, the fixed corner (or corner 0) stays.
        public void SetSide(SketchSegment side, double length)
        {
            bool horizontal = Math.Abs(side.End.PY - side.Start.PY) < Math.Abs(side.End.PX - side.Start.PX);
            var anchor = Corners.FirstOrDefault(c => c.Fixed) ?? Corners[0];
            if (horizontal)
            {
                double xmin = Corners.Min(c => c.PX), xmax = Corners.Max(c => c.PX);
                bool anchorAtMin = Math.Abs(anchor.PX - xmin) <= Math.Abs(anchor.PX - xmax);
                double ax = anchor.PX;
                foreach (var c in Corners)
                    if (Math.Abs(c.PX - ax) > 1e-12) c.PX = anchorAtMin ? ax + length : ax - length;
            }
            else
            {
                double ymin = Corners.Min(c => c.PY), ymax = Corners.Max(c => c.PY);
                bool anchorAtMin = Math.Abs(anchor.PY - ymin) <= Math.Abs(anchor.PY - ymax);
                double ay = anchor.PY;
                foreach (var c in Corners)
                    if (Math.Abs(c.PY - ay) > 1e-12) c.PY = anchorAtMin ? ay + length : ay - length;
            }
        }
    }

    public class SketchRelationManager
    {
        internal Sketch Owner;
        internal SketchRelationManager(Sketch s) { Owner = s; }
    }

    public class SketchPoint
    {
        internal Sketch Owner;
        internal string PName = "";
        internal double PX, PY, PZ;
        internal bool Fixed;

        public double X { get { return PX; } set { PX = value; } }
        public double Y { get { return PY; } set { PY = value; } }
        public double Z { get { return PZ; } set { PZ = value; } }

        public bool SetCoords(double X, double Y, double Z)
        {
            PX = X; PY = Y; PZ = Z;
            return true;
        }

        public bool Select4(bool Append, SelectData Data)
        {
            if (Owner == null || Owner.Doc == null) return false;
            return Owner.Doc.SelMgr.Add(this, Append, 0, null);
        }

        internal double[] ModelPoint() { return Owner.ToModel(PX, PY); }
        public override string ToString() { return PName + "@" + (Owner == null ? "" : Owner.FeatName); }
    }

    public class SketchSegment
    {
        internal Sketch Owner;
        internal string SName = "";
        internal int Kind;                            // swSketchSegments_e: 0 line, 1 arc/circle, 4 text
        internal SketchPoint Start, End, Center;
        internal double Radius;
        internal string TextValue = "";
        internal SketchRect Rect;
        internal int[] Ids = new int[2];

        // Segment type as swSketchSegments_e (hides object.GetType for VB's seg.GetType).
        public new int GetType() { return Kind; }

        // The curve in sketch space, as the API gives it (ModelToSketchTransform.Inverse maps it
        // into the model).
        public Curve GetCurve()
        {
            if (Kind == 0 && Start != null && End != null)
                return Curve.Line(new[] { Start.PX, Start.PY, 0.0 }, new[] { End.PX, End.PY, 0.0 });
            if (Kind == 1 && Center != null)
                return Curve.Circle(new[] { Center.PX, Center.PY, 0.0 }, new[] { 0.0, 0.0, 1.0 }, Radius);
            return null;
        }

        public SketchPoint GetStartPoint2() { return Start; }
        public SketchPoint GetEndPoint2() { return End; }

        public object GetID() { return new[] { Ids[0], Ids[1] }; }

        public bool Select2(bool Append, object Mark)
        {
            if (Owner == null || Owner.Doc == null) return false;
            int m = 0;
            try { m = Mark == null ? 0 : Convert.ToInt32(Mark); } catch { }
            return Owner.Doc.SelMgr.Add(this, Append, m, null);
        }

        public bool Select4(bool Append, SelectData Data)
        {
            if (Owner == null || Owner.Doc == null) return false;
            return Owner.Doc.SelMgr.Add(this, Append, 0, null);
        }

        public string Text
        {
            get { return TextValue; }
            set { TextValue = value ?? ""; }
        }

        internal double Length()
        {
            if (Kind == 0 && Start != null && End != null)
            {
                double dx = End.PX - Start.PX, dy = End.PY - Start.PY;
                return Math.Sqrt(dx * dx + dy * dy);
            }
            if (Kind == 1) return 2 * Math.PI * Radius;
            return 0;
        }

        public override string ToString() { return SName + "@" + (Owner == null ? "" : Owner.FeatName); }
    }

    internal enum DimKind { LineLength, PointDistance, PointLine, Radius, Diameter, Depth, Angle, Other }

    // A dimension: its value is kept in system units (metres, radians). Sketch dimensions drive
    // their sketch (Sketch.Solve); feature dimensions (extrusion depth "D1") drive the body.
    public class Dimension
    {
        internal ModelDoc2 Doc;
        internal Feature OwnerFeature;
        internal string DimName = "D1";
        internal double Value;
        internal DimKind Kind = DimKind.Other;
        internal SketchSegment Seg;
        internal SketchPoint P1, P2;
        internal bool Horizontal, Vertical;
        internal DisplayDimension Display;

        public string FullName
        {
            get { return DimName + "@" + (OwnerFeature == null ? "" : OwnerFeature.FeatName) + "@" + (Doc == null ? "" : Doc.Title); }
        }

        public string Name
        {
            get { return DimName; }
            set { if (!string.IsNullOrEmpty(value)) DimName = value; }
        }

        public object GetSystemValue3(int WhichConfigurations, object Config_names)
        {
            return new double[] { Value };
        }

        public int SetSystemValue3(double NewValue, int WhichConfigurations, object Config_names)
        {
            if (double.IsNaN(NewValue) || double.IsInfinity(NewValue)) return (int)swSetValueReturnStatus_e.swSetValue_InvalidValue;
            Value = NewValue;
            if (OwnerFeature is Sketch s) s.Solve();
            return (int)swSetValueReturnStatus_e.swSetValue_Successful;
        }

        public override string ToString() { return FullName + " = " + Value.ToString(System.Globalization.CultureInfo.InvariantCulture); }
    }

    public class DisplayDimension
    {
        internal Dimension Dim;
        internal Annotation Ann;

        public Annotation GetAnnotation()
        {
            if (Ann == null) Ann = new Annotation { Owner = this, Doc = Dim == null ? null : Dim.Doc };
            return Ann;
        }

        public Dimension GetDimension() { return Dim; }
    }

    public class Annotation
    {
        internal ModelDoc2 Doc;
        internal object Owner;
        internal string LayerName = "";
        internal string TextValue = "";
        internal double[] Position = { 0, 0, 0 };
        internal List<TextFormat> Formats = new List<TextFormat> { new TextFormat() };

        public string Layer { get { return LayerName; } set { LayerName = value ?? ""; } }

        // Index counts from 0; an index one past the end (the count) is taken as the last format.
        public TextFormat GetTextFormat(int Index)
        {
            if (Index == Formats.Count && Index > 0) Index--;
            return Index >= 0 && Index < Formats.Count ? Formats[Index] : null;
        }

        public int GetTextFormatCount() { return Formats.Count; }

        public bool SetTextFormat(int Index, bool UseDoc, object TextFormat)
        {
            if (Index == Formats.Count && Index > 0) Index--;
            if (Index < 0 || Index >= Formats.Count) return false;
            if (UseDoc) Formats[Index] = new TextFormat();
            else if (TextFormat is TextFormat tf) Formats[Index] = tf;
            else return false;
            return true;
        }

        public bool Select3(bool AppendFlag, SelectData Data)
        {
            if (Doc == null) return false;
            return Doc.SelMgr.Add(Owner ?? this, AppendFlag, 0, null);
        }
    }

    public class TextFormat
    {
        public int CharHeightInPts { get; set; } = 12;
    }

    // An attribute definition (SldWorks.DefineAttribute). Parameters are (name, type, default).
    public class AttributeDef
    {
        internal SldWorks App;
        internal string DefName = "";
        internal bool Registered;
        internal List<(string Name, int Type, double Default)> Params = new List<(string, int, double)>();

        public bool AddParameter(string NameIn, int Type, double DefaultValue, int Options)
        {
            if (string.IsNullOrEmpty(NameIn) || Registered) return false;
            if (Params.Any(p => string.Equals(p.Name, NameIn, StringComparison.OrdinalIgnoreCase))) return false;
            Params.Add((NameIn, Type, DefaultValue));
            return true;
        }

        // False when this definition, or another of the same name, is already registered.
        public bool Register()
        {
            if (Registered) return false;
            if (App != null)
            {
                if (App.AttributeDefs.ContainsKey(DefName.ToUpperInvariant())) return false;
                App.AttributeDefs[DefName.ToUpperInvariant()] = this;
            }
            Registered = true;
            return true;
        }

        // Makes an attribute feature named NameIn; an owner feature takes it as a sub-feature,
        // an owner face or edge keeps it (Entity.FindAttribute); the document as owner (or Nothing)
        // makes a top-level attribute. Nothing if the definition is not registered or the name is in use.
        public Attribute CreateInstance5(object OwnerDoc, object OwnerEntity, string NameIn, int Options, int ConfigurationOption)
        {
            var doc = OwnerDoc as ModelDoc2;
            if (doc == null || string.IsNullOrEmpty(NameIn) || !Registered) return null;
            if (doc.FindFeature(NameIn) != null) return null;
            var a = new Attribute { Def = this, OwnerEntity = OwnerEntity as Entity };
            foreach (var p in Params)
                a.Params.Add(new Parameter { PName = p.Name, PType = p.Type, DoubleValue = p.Default, StringValue = p.Type == (int)swParamType_e.swParamTypeString ? "" : p.Default.ToString(System.Globalization.CultureInfo.InvariantCulture) });
            doc.AddFeature(a, NameIn);
            if (OwnerEntity is Feature of && of.Doc == doc)
            {
                a.Owner = of;
                of.SubFeatures.Add(a);
            }
            return a;
        }
    }

    // An attribute instance: also the attribute feature (type name "Attribute").
    public class Attribute : Feature
    {
        internal AttributeDef Def;
        internal Entity OwnerEntity;
        internal List<Parameter> Params = new List<Parameter>();

        public Attribute() { TypeName = "Attribute"; }

        public override int GetType() { return (int)swSelectType_e.swSelATTRIBUTES; }

        public bool Delete(bool WithUndo)
        {
            if (Doc == null) return false;
            Doc.DeleteFeature(this);
            return true;
        }

        public Parameter GetParameter(string NameIn)
        {
            return Params.FirstOrDefault(p => string.Equals(p.PName, NameIn, StringComparison.OrdinalIgnoreCase));
        }
    }

    public class Parameter
    {
        internal string PName = "";
        internal int PType;
        internal double DoubleValue;
        internal string StringValue = "";

        public double GetDoubleValue() { return DoubleValue; }
        public string GetStringValue() { return StringValue; }

        public bool SetDoubleValue2(double Value, int Config_opt, object Config_names)
        {
            DoubleValue = Value;
            StringValue = Value.ToString(System.Globalization.CultureInfo.InvariantCulture);
            return true;
        }

        public bool SetStringValue2(string Value, int Config_opt, object Config_names)
        {
            StringValue = Value ?? "";
            double d;
            if (double.TryParse(StringValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out d)) DoubleValue = d;
            return true;
        }

        public override string ToString() { return PName + "=" + StringValue; }
    }
}
