// Stand-in for the SolidWorks API (the CAD host), written for this project.
// SldWorks: the application. Host-side entry points (not in the real API, for the example and
// the tests): New SldWorks(), NewPart() (a part titled "Part1", "Part2", ... that becomes the
// active document), OpenDoc(FileName, Type) (reads the stand-in's XML part format, see PartXml.cs),
// Visible (True shows the graphics window, the Frame; see Frame.cs). No other add-in is loaded:
// GetAddInObject answers Nothing.
// Selection filters: SetSelectionFilter(s) switch types on or off, SetApplySelectionFilter turns
// filtering on; they only restrict the user's picks (Frame.Pick), not selections made by code.
using System;
using System.Collections.Generic;
using System.Linq;

namespace SolidWorks.Interop.sldworks
{
    public class SldWorks
    {
        internal ModelDoc2 Active;
        internal Dictionary<int, bool> Toggles = new Dictionary<int, bool>();
        internal HashSet<int> Filters = new HashSet<int>();
        internal bool ApplyFilter;
        internal Dictionary<string, AttributeDef> AttributeDefs = new Dictionary<string, AttributeDef>();
        internal Frame FrameWindow;
        private readonly MathUtility mathUtility = new MathUtility();
        private readonly Modeler modeler = new Modeler();
        private bool visible;
        private int partCounter;

        public SldWorks()
        {
            Toggles[(int)swconst.swUserPreferenceToggle_e.swInputDimValOnCreate] = true;
        }

        // ---- host-side entry points ----

        public object NewPart()
        {
            var doc = new PartDoc(this, "Part" + (++partCounter));
            doc.AddDefaultPlanes();
            AddDoc(doc);
            return doc;
        }

        public ModelDoc2 OpenDoc(string FileName, int Type)
        {
            var doc = PartXml.Load(this, FileName);
            if (doc == null) return null;
            AddDoc(doc);
            return doc;
        }

        internal void AddDoc(ModelDoc2 doc)
        {
            Active = doc;
            if (FrameWindow != null) FrameWindow.RefreshList();
        }

        public bool Visible
        {
            get { return visible; }
            set
            {
                visible = value;
                if (value) { var f = Frame(); f.Show(); f.RefreshList(); System.Windows.Forms.Application.DoEvents(); }
                else if (FrameWindow != null) FrameWindow.Hide();
            }
        }

        // ---- API ----

        public ModelDoc2 ActiveDoc { get { return Active; } }

        public Frame Frame()
        {
            if (FrameWindow == null || FrameWindow.IsDisposed)
            {
                FrameWindow = new Frame(this);
                var h = FrameWindow.Handle;   // create the real window handle now
            }
            return FrameWindow;
        }

        public int FrameLeft
        {
            get { return Frame().Left; }
            set { Frame().Left = value; }
        }

        public int FrameTop
        {
            get { return Frame().Top; }
            set { Frame().Top = value; }
        }

        // swWindowState_e: 0 normal, 1 maximized, 2 minimized.
        public int FrameState
        {
            get
            {
                var f = Frame();
                return f.WindowState == System.Windows.Forms.FormWindowState.Minimized ? 2 : f.WindowState == System.Windows.Forms.FormWindowState.Maximized ? 1 : 0;
            }
            set
            {
                var f = Frame();
                f.WindowState = value == 2 ? System.Windows.Forms.FormWindowState.Minimized : value == 1 ? System.Windows.Forms.FormWindowState.Maximized : System.Windows.Forms.FormWindowState.Normal;
            }
        }

        public MathUtility GetMathUtility() { return mathUtility; }

        public Modeler GetModeler() { return modeler; }

        // The selection types whose filter is on (an empty array when none).
        public object GetSelectionFilters() { return Filters.OrderBy(i => i).ToArray(); }

        public bool GetApplySelectionFilter() { return ApplyFilter; }

        public void SetApplySelectionFilter(bool State) { ApplyFilter = State; }

        public void SetSelectionFilter(int SelType, bool State)
        {
            if (State) Filters.Add(SelType); else Filters.Remove(SelType);
        }

        public void SetSelectionFilters(object SelType, bool State)
        {
            if (SelType == null) return;
            foreach (var d in Num.ToDoubles(SelType)) SetSelectionFilter((int)d, State);
        }

        // Whether a user pick of this selection type passes the filters.
        internal bool FilterAllows(int selType)
        {
            if (!ApplyFilter || Filters.Count == 0) return true;
            return Filters.Contains(selType);
        }

        public bool GetUserPreferenceToggle(int UserPreferenceValue)
        {
            bool v;
            return Toggles.TryGetValue(UserPreferenceValue, out v) && v;
        }

        public void SetUserPreferenceToggle(int UserPreferenceValue, bool OnFlag) { Toggles[UserPreferenceValue] = OnFlag; }

        // The application's integer settings are all 0 (the stand-in keeps none).
        public int GetUserPreferenceIntegerValue(int UserPreferenceValue) { return 0; }

        public void AllowFailedFeatureCreation(bool YesNo) { }

        // The definition registered under this name in this session, else a new unregistered one
        // (add its parameters, then Register; CreateInstance5 answers Nothing until it is registered).
        public AttributeDef DefineAttribute(string Name)
        {
            AttributeDef d;
            if (Name != null && AttributeDefs.TryGetValue(Name.ToUpperInvariant(), out d)) return d;
            return new AttributeDef { App = this, DefName = Name ?? "" };
        }

        public object GetAddInObject(string Clsid) { return null; }
    }
}
