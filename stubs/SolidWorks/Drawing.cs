// Stand-in for the SolidWorks API (the CAD host), written for this project.
// Drawing views: a DrawingDoc holds views (the first one is the sheet, as in the API), each with
// a name, a model-to-view transform and annotations. Drawings come only from the XML format
// (PartXml.cs); nothing in the stand-in draws them.
using System.Collections.Generic;
using System.Linq;

namespace SolidWorks.Interop.sldworks
{
    public class View
    {
        internal DrawingDoc Doc;
        internal string ViewName = "";
        internal MathTransform Xform = new MathTransform();
        internal List<Annotation> Annotations = new List<Annotation>();

        public int GetAnnotationCount() { return Annotations.Count; }

        public object GetAnnotations() { return Annotations.Count == 0 ? null : Annotations.Cast<object>().ToArray(); }

        public string GetName2() { return ViewName; }

        public View GetNextView()
        {
            if (Doc == null) return null;
            int i = Doc.Views.IndexOf(this);
            return i >= 0 && i + 1 < Doc.Views.Count ? Doc.Views[i + 1] : null;
        }

        public MathTransform ModelToViewTransform
        {
            get { return new MathTransform((double[])Xform.A.Clone()); }
            set { if (value != null) Xform = new MathTransform((double[])value.A.Clone()); }
        }

        public string Name
        {
            get { return ViewName; }
            set { ViewName = value ?? ""; }
        }
    }
}
