// Stand-in for the SolidWorks API (the CAD host), written for this project.
// swpublished: the manipulator handler interfaces that the add-in implements
// (001/ManipHdlr.vb implements SwManipulatorHandler, 001/swArrowManipHdlr.vb SwManipulatorHandler2).
namespace SolidWorks.Interop.swpublished
{
    public interface ISwManipulatorHandler
    {
        bool OnDelete(object pManipulator);
        void OnDirectionFlipped(object pManipulator);
        bool OnDoubleValueChanged(object pManipulator, int Id, ref double Value);
        void OnEndDrag(object pManipulator);
        void OnEndNoDrag(object pManipulator, int handleIndex);
        void OnHandleRmbSelected(object pManipulator, int handleIndex);
        void OnHandleSelected(object pManipulator, int handleIndex);
        void OnItemSetFocus(object pManipulator, int Id);
        bool OnLmbSelected(object pManipulator);
        bool OnStringValueChanged(object pManipulator, int Id, ref string Value);
        void OnUpdateDrag(object pManipulator, int handleIndex, object newPosMathPt);
    }

    public interface SwManipulatorHandler : ISwManipulatorHandler
    {
    }

    public interface SwManipulatorHandler2
    {
        bool OnHandleLmbSelected(object pManipulator);
        bool OnDelete(object pManipulator);
        void OnDirectionFlipped(object pManipulator);
        bool OnDoubleValueChanged(object pManipulator, int Id, ref double Value);
        void OnEndDrag(object pManipulator, int handleIndex);
        void OnEndNoDrag(object pManipulator, int handleIndex);
        void OnHandleRmbSelected(object pManipulator, int handleIndex);
        void OnHandleSelected(object pManipulator, int handleIndex);
        void OnItemSetFocus(object pManipulator, int Id);
        bool OnStringValueChanged(object pManipulator, int Id, ref string Value);
        void OnUpdateDrag(object pManipulator, int handleIndex, object newPosMathPt);
    }
}
