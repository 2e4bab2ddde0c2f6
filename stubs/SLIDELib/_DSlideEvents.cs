// Stands in for SLIDELib._DSlideEvents, the event interface of the slide viewer ActiveX control
// (slide.ocx), which AxSLIDELib.AxSlideEventMulticaster (004_AxSLIDELib) implements.
namespace SLIDELib
{
    public interface _DSlideEvents
    {
        void LButtonDown();

        void LButtonDblClk();

        void LButtonUp();

        void RButtonDown();

        void RButtonDblClk();

        void RButtonUp();

        void MButtonDown();

        void MButtonDblClk();

        void MButtonUp();
    }
}
