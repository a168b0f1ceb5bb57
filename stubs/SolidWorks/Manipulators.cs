// Stand-in for the SolidWorks API (the CAD host), written for this project.
// Manipulators: ModelViewManager.CreateManipulator(type, handler) gives a Manipulator; type 0 is a
// triad, type 1 a drag arrow (swManipulatorType_e). GetSpecificManipulator returns the
// TriadManipulator or DragArrowManipulator. A shown drag arrow appears in the graphics window
// (Frame) as a number box; changing it (or Frame.Drag(value)) calls the handler's
// OnDoubleValueChanged(specific manipulator, 0, value) with the arrow's new length in metres.
// Getters of points and vectors return copies, as the COM API hands out new objects.
using System;
using SolidWorks.Interop.swpublished;

namespace SolidWorks.Interop.sldworks
{
    public class Manipulator
    {
        internal int Type;
        internal object Handler;
        internal object Specific;
        internal ModelDoc2 ShownIn;

        public object GetSpecificManipulator() { return Specific; }

        public void Remove()
        {
            if (ShownIn != null)
            {
                ShownIn.Manipulators.Remove(this);
                ShownIn.NotifyChanged();
            }
            ShownIn = null;
        }

        public bool Show(ModelDoc2 ModelDoc)
        {
            if (ModelDoc == null) return false;
            if (ShownIn != null && ShownIn != ModelDoc) ShownIn.Manipulators.Remove(this);
            ShownIn = ModelDoc;
            if (!ModelDoc.Manipulators.Contains(this)) ModelDoc.Manipulators.Add(this);
            ModelDoc.NotifyChanged();
            return true;
        }

        public void UpdatePosition()
        {
            if (ShownIn != null) ShownIn.NotifyChanged();
        }

        // Drive the handler as a drag of the arrow to a new length (metres).
        internal bool DragTo(double value)
        {
            if (Specific is DragArrowManipulator arrow) arrow.LengthValue = value;
            double v = value;
            if (Handler is SwManipulatorHandler2 h2) return h2.OnDoubleValueChanged(Specific, 0, ref v);
            if (Handler is ISwManipulatorHandler h1) return h1.OnDoubleValueChanged(Specific, 0, ref v);
            return false;
        }
    }

    public class DragArrowManipulator
    {
        internal Manipulator Owner;
        internal double[] DirectionV = { 0, 0, 1 };
        internal double[] OriginP = { 0, 0, 0 };
        internal double LengthValue = 0.01;
        internal double OppositeLength = 0.01;
        internal bool Fixed, ShowOpposite;

        public MathVector Direction
        {
            get { return new MathVector(DirectionV); }
            set { if (value != null) DirectionV = Num.Copy3(value.V); }
        }

        public bool FixedLength { get { return Fixed; } set { Fixed = value; } }

        public double Length { get { return LengthValue; } set { LengthValue = value; } }

        public double LengthOppositeDirection { get { return OppositeLength; } set { OppositeLength = value; } }

        public MathPoint Origin
        {
            get { return new MathPoint(OriginP); }
            set { if (value != null) OriginP = Num.Copy3(value.P); }
        }

        public bool ShowOppositeDirection { get { return ShowOpposite; } set { ShowOpposite = value; } }

        public bool Update()
        {
            if (Owner != null && Owner.ShownIn != null) Owner.ShownIn.NotifyChanged();
            return true;
        }
    }

    public class TriadManipulator
    {
        internal Manipulator Owner;
        internal double[] OriginP = { 0, 0, 0 };
        internal double[] X = { 1, 0, 0 }, Y = { 0, 1, 0 }, Z = { 0, 0, 1 };

        public int Cursor { get; set; }
        public int DoNotShow { get; set; }

        public MathPoint Origin
        {
            get { return new MathPoint(OriginP); }
            set { if (value != null) OriginP = Num.Copy3(value.P); }
        }

        public MathVector XAxis { get { return new MathVector(X); } set { if (value != null) X = Num.Copy3(value.V); } }
        public MathVector YAxis { get { return new MathVector(Y); } set { if (value != null) Y = Num.Copy3(value.V); } }
        public MathVector ZAxis { get { return new MathVector(Z); } set { if (value != null) Z = Num.Copy3(value.V); } }

        public void UpdatePosition()
        {
            if (Owner != null && Owner.ShownIn != null) Owner.ShownIn.NotifyChanged();
        }
    }

    public class ModelViewManager
    {
        internal ModelDoc2 Doc;

        public Manipulator CreateManipulator(int Type, object Handler)
        {
            var m = new Manipulator { Type = Type, Handler = Handler };
            if (Type == 1) m.Specific = new DragArrowManipulator { Owner = m };
            else if (Type == 0) m.Specific = new TriadManipulator { Owner = m };
            else return null;
            return m;
        }

        // The FeatureManager tabs: none besides the host's own tree.
        public object GetFeatureManagerTabs() { return null; }
    }
}
