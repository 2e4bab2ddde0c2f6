// The interfaces, coclass interfaces and event delegates of the CADViewX type library that the
// classes, sink helpers and event providers of this part name. Members are given only where a
// caller uses them (IDXFImage.Rotate, called by projNetSlide through AxCADViewX.DXFImage).
namespace CADViewLib
{
    /// <summary>
    /// The one interface here with a member: DxfDrawing implements it through the DXFImage coclass
    /// interface, and CADViewX.DXFImage hands it out, so Rotate is what a caller can reach on a
    /// loaded drawing.
    /// </summary>
    public interface IDXFImage
    {
        /// <summary>
        /// Angle is in degrees, and each call turns the drawing further from where earlier calls
        /// left it, because DxfDrawing.Rotate composes the new turn with the stored one; Axis
        /// values other than axisX and axisY fall to the Z case there.
        /// </summary>
        void Rotate(TxAxes Axis, double Angle);
    }

    /// <summary>
    /// Like the other empty interfaces below, this declares no members, so holding one gives only
    /// its type to the classes and sinks that name it.
    /// </summary>
    public interface IBlock
    {
    }

    public interface ICADLine
    {
    }

    public interface ICGMImage
    {
    }

    public interface ICircle
    {
    }

    public interface IConverter
    {
    }

    public interface IDimension
    {
    }

    public interface IEllipse
    {
    }

    public interface IEntity
    {
    }

    public interface IGroup
    {
    }

    public interface IHPGLImage
    {
    }

    public interface IImageEnt
    {
    }

    public interface ISVGImage
    {
    }

    public interface ISolid
    {
    }

    public interface ISpline
    {
    }

    public interface IText
    {
    }

    public interface IToolBox
    {
    }

    public interface IBlockEvents
    {
    }

    /// <summary>
    /// Unlike the other event interfaces, this lists the three callbacks of an entity event sink,
    /// matching in signature the IEllipseEvents delegates further down, though its OnIterate calls
    /// its argument Entity where the delegate says Item.
    /// </summary>
    public interface IEllipseEvents
    {
        void OnDraw();

        void OnBoxPointProc(double X, double Y, double Z);

        /// <summary>
        /// The entity arrives typed as object, so a handler must cast it to the interface it
        /// expects.
        /// </summary>
        void OnIterate(object Entity);
    }

    public interface ICADLineEvents
    {
    }

    public interface ICircleEvents
    {
    }

    public interface IConverterEvents
    {
    }

    public interface IDXFImageEvents
    {
    }

    public interface IEntityEvents
    {
    }

    public interface IGroupEvents
    {
    }

    public interface ITextEvents
    {
    }

    public interface IToolBoxEvents
    {
    }

    /// <summary>
    /// These _Event interfaces carry no add_ or remove_ members here; that subscription form is
    /// spelt out for arcs on ArcClass at the end.
    /// </summary>
    public interface IBlockEvents_Event
    {
    }

    public interface ICADLineEvents_Event
    {
    }

    public interface ICircleEvents_Event
    {
    }

    public interface IConverterEvents_Event
    {
    }

    public interface IDXFImageEvents_Event
    {
    }

    public interface IEllipseEvents_Event
    {
    }

    public interface IEntityEvents_Event
    {
    }

    public interface IGroupEvents_Event
    {
    }

    public interface IInsertEvents_Event
    {
    }

    public interface ILayerEvents_Event
    {
    }

    public interface ILayoutEvents_Event
    {
    }

    public interface IPolylineEvents_Event
    {
    }

    public interface ITextEvents_Event
    {
    }

    public interface IToolBoxEvents_Event
    {
    }

    public interface IVertexEvents_Event
    {
    }

    /// <summary>
    /// Each coclass interface adds nothing to the interface it extends, so a value typed as, say,
    /// DXFImage offers exactly the members of IDXFImage.
    /// </summary>
    public interface Arc : IArc
    {
    }

    public interface AttDef : IAttDef
    {
    }

    public interface Attrib : IAttrib
    {
    }

    public interface Block : IBlock
    {
    }

    public interface CADLine : ICADLine
    {
    }

    public interface CGMImage : ICGMImage
    {
    }

    public interface Circle : ICircle
    {
    }

    public interface Converter : IConverter
    {
    }

    public interface DXFImage : IDXFImage
    {
    }

    public interface Dimension : IDimension
    {
    }

    public interface Ellipse : IEllipse
    {
    }

    public interface Entity : IEntity
    {
    }

    public interface Group : IGroup
    {
    }

    public interface HPGLImage : IHPGLImage
    {
    }

    public interface ImageEnt : IImageEnt
    {
    }

    public interface Insert : IInsert
    {
    }

    public interface Layer : ILayer
    {
    }

    public interface Layout : ILayout
    {
    }

    public interface Polyline : IPolyline
    {
    }

    public interface SVGImage : ISVGImage
    {
    }

    public interface Solid : ISolid
    {
    }

    public interface Spline : ISpline
    {
    }

    public interface Text : IText
    {
    }

    public interface ToolBox : IToolBox
    {
    }

    public interface Vertex : IVertex
    {
    }

    /// <summary>
    /// The entity delegates come in OnDraw, OnBoxPointProc and OnIterate sets per entity kind, with
    /// ITextEvents having only the first two; all return void, so a handler can't hand a value back
    /// to the source.
    /// </summary>
    public delegate void IBlockEvents_OnDrawEventHandler();

    public delegate void IBlockEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);

    public delegate void IBlockEvents_OnIterateEventHandler(object Item);

    public delegate void ICADLineEvents_OnDrawEventHandler();

    public delegate void ICADLineEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);

    public delegate void ICADLineEvents_OnIterateEventHandler(object Item);

    public delegate void IEllipseEvents_OnDrawEventHandler();

    public delegate void IEllipseEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);

    public delegate void IEllipseEvents_OnIterateEventHandler(object Item);

    public delegate void ITextEvents_OnDrawEventHandler();

    public delegate void ITextEvents_OnBoxPointProcEventHandler(double X, double Y, double Z);

    /// <summary>
    /// The DXFImage events form their own set: four take no arguments, and Progress carries a
    /// stage, a percentage, a redraw flag, a rectangle and a message.
    /// </summary>
    public delegate void IDXFImageEvents_OnLayoutChangeEventHandler();

    public delegate void IDXFImageEvents_OnConnectEventHandler();

    public delegate void IDXFImageEvents_OnDisconnectEventHandler();

    public delegate void IDXFImageEvents_ChangedEventHandler();

    /// <summary>
    /// PercentDone is a byte, so no value above 255 can be passed.
    /// </summary>
    public delegate void IDXFImageEvents_ProgressEventHandler(TxProgressStage Stage, byte PercentDone, bool RedrawNow, TxRectLong R, string Msg);

    // The event subscriptions of the arc coclass, in the add_/remove_ form of IArcEvents_Event.
    public partial class ArcClass
    {
        /// <summary>
        /// These add_ and remove_ methods have no C# body: MethodImplOptions.InternalCall marks
        /// each as supplied by the runtime, and being virtual they can be overridden in a derived
        /// class. Each add_ is paired with a remove_ taking the same delegate type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void add_OnDraw(IArcEvents_OnDrawEventHandler handler);
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void remove_OnDraw(IArcEvents_OnDrawEventHandler handler);
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void add_OnBoxPointProc(IArcEvents_OnBoxPointProcEventHandler handler);
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void remove_OnBoxPointProc(IArcEvents_OnBoxPointProcEventHandler handler);
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void add_OnIterate(IArcEvents_OnIterateEventHandler handler);
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void remove_OnIterate(IArcEvents_OnIterateEventHandler handler);
    }
}
