// Stand-in for the SolidWorks API (the CAD host), written for this project.
// The graphics area: a small WinForms window that is the application's Frame. GetHWnd gives
// its real window handle. It is created by SldWorks.Frame() (or FrameLeft/FrameTop/FrameState,
// ModelView.GetVisibleBox) and shown when SldWorks.Visible is set to True.
// It lists the active document's features, faces and edges; clicking an item is the user's
// pick (Ctrl+click adds to the selection): the item goes to the SelectionMgr if the active
// selection filters allow its type, with a pick point (a face's centre, an edge's midpoint),
// and then a PartDoc raises NewSelectionNotify. A drag arrow that a manipulator shows appears
// as a number box (the arrow's length in metres); changing it drags the arrow: the handler's
// OnDoubleValueChanged is called with the new length.
// For tests: Pick(entity) / Pick(entity, append) do what a click does (False when the filter
// refuses the entity or no document is open) and Drag(value) drives the shown drag arrow.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace SolidWorks.Interop.sldworks
{
    public class Frame : Form
    {
        internal SldWorks App;
        private readonly ListBox list = new ListBox();
        private readonly Label status = new Label();
        private readonly Panel arrowPanel = new Panel();
        private readonly Label arrowLabel = new Label();
        private readonly NumericUpDown arrowBox = new NumericUpDown();
        private bool refreshing;
        private bool settingArrow;
        private bool dirty = true;

        private class Item
        {
            public object Obj;
            public string Text;
            public override string ToString() { return Text; }
        }

        internal Frame(SldWorks app)
        {
            App = app;
            Text = "SolidWorks stand-in";
            ClientSize = new Size(460, 520);
            StartPosition = FormStartPosition.Manual;
            Location = new Point(40, 40);
            ShowInTaskbar = true;

            status.Dock = DockStyle.Bottom;
            status.Height = 40;
            status.Text = "";

            arrowPanel.Dock = DockStyle.Top;
            arrowPanel.Height = 30;
            arrowPanel.Visible = false;
            arrowLabel.Text = "Drag arrow length (m):";
            arrowLabel.AutoSize = true;
            arrowLabel.Location = new Point(4, 7);
            arrowBox.Location = new Point(170, 4);
            arrowBox.Width = 120;
            arrowBox.DecimalPlaces = 4;
            arrowBox.Increment = 0.001m;
            arrowBox.Minimum = -1000m;
            arrowBox.Maximum = 1000m;
            arrowBox.ValueChanged += (s, e) => { if (!settingArrow) Drag((double)arrowBox.Value); };
            arrowPanel.Controls.Add(arrowLabel);
            arrowPanel.Controls.Add(arrowBox);

            list.Dock = DockStyle.Fill;
            list.IntegralHeight = false;
            list.MouseClick += (s, e) =>
            {
                int i = list.IndexFromPoint(e.Location);
                if (i < 0 || i >= list.Items.Count) return;
                var it = list.Items[i] as Item;
                if (it != null && it.Obj != null) Pick(it.Obj, (Control.ModifierKeys & Keys.Control) != 0);
            };

            Controls.Add(list);
            Controls.Add(arrowPanel);
            Controls.Add(status);
            FormClosing += (s, e) => { if (e.CloseReason == CloseReason.UserClosing) { e.Cancel = true; Hide(); } };
        }

        public int GetHWnd() { return Handle.ToInt32(); }

        // ---- for tests and the window's own clicks ----

        public bool Pick(object entity) { return Pick(entity, false); }

        public bool Pick(object entity, bool append)
        {
            var doc = App.Active;
            if (doc == null || entity == null) return false;
            int type = SelectionMgr.TypeOf(entity);
            if (!App.FilterAllows(type)) { SetStatus("Filter refuses " + Describe(entity)); return false; }
            doc.SelMgr.Add(entity, append, 0, SelectionMgr.DefaultPoint(entity));
            SetStatus("Picked " + Describe(entity));
            var part = doc as PartDoc;
            if (part != null) part.RaiseNewSelectionNotify();
            return true;
        }

        public void Drag(double value)
        {
            var doc = App.Active;
            if (doc == null) return;
            var m = doc.Manipulators.LastOrDefault(x => x.Specific is DragArrowManipulator);
            if (m == null) return;
            m.DragTo(value);
            SyncArrow(doc);
        }

        // ---- display ----

        internal int[] GraphicsScreenBox()
        {
            var r = list.RectangleToScreen(list.ClientRectangle);
            return new[] { r.Left, r.Top, r.Right, r.Bottom };
        }

        internal void ModelChanged(ModelDoc2 doc)
        {
            dirty = true;
            if (doc == App.Active && Visible && !refreshing && doc.ActiveView.EnableGraphicsUpdate) RefreshList();
        }

        internal void RefreshList()
        {
            if (refreshing || IsDisposed) return;
            refreshing = true;
            try
            {
                dirty = false;
                var doc = App.Active;
                Text = "SolidWorks stand-in" + (doc == null ? "" : " - " + doc.Title);
                list.BeginUpdate();
                list.Items.Clear();
                if (doc != null)
                {
                    doc.EnsureBuilt();
                    var selected = doc.SelMgr.Items.Select(i => i.Obj).ToList();
                    Func<object, string> mark = o => selected.Contains(o) ? "* " : "  ";
                    foreach (var f in doc.Features)
                    {
                        string sub = f.Owner != null ? "    " : "";
                        list.Items.Add(new Item { Obj = f, Text = mark(f) + sub + f.FeatName + " [" + f.TypeName + "]" + (f.Suppressed ? " (suppressed)" : "") });
                    }
                    foreach (var face in doc.AllFaces())
                        list.Items.Add(new Item { Obj = face, Text = mark(face) + face.Describe() + " " + Fmt(face.Centre()) });
                    foreach (var e in doc.AllEdges())
                        list.Items.Add(new Item { Obj = e, Text = mark(e) + "Edge " + Fmt(e.S) + " - " + Fmt(e.E) + (e.Arc != null ? " (circle)" : "") + (e.Highlighted ? " (highlighted)" : "") });
                    foreach (var b in doc.TempBodies.Where(b => !b.Hidden))
                        list.Items.Add(new Item { Obj = null, Text = "  (preview) " + b });
                }
                list.EndUpdate();
                SyncArrow(doc);
            }
            finally { refreshing = false; }
        }

        private void SyncArrow(ModelDoc2 doc)
        {
            var m = doc == null ? null : doc.Manipulators.LastOrDefault(x => x.Specific is DragArrowManipulator);
            arrowPanel.Visible = m != null;
            if (m == null) return;
            var a = (DragArrowManipulator)m.Specific;
            settingArrow = true;
            try
            {
                decimal v = (decimal)Math.Max(-1000, Math.Min(1000, a.LengthValue));
                if (arrowBox.Value != v) arrowBox.Value = v;
            }
            finally { settingArrow = false; }
        }

        private void SetStatus(string text) { status.Text = text; }

        private static string Describe(object o)
        {
            if (o is Entity e) return e.Describe();
            return o.ToString();
        }

        private static string Fmt(double[] p)
        {
            return string.Format(System.Globalization.CultureInfo.InvariantCulture, "({0:0.####}, {1:0.####}, {2:0.####})", p[0], p[1], p[2]);
        }
    }
}
