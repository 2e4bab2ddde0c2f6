/*
 * Declares managed COM interop types for a CAD viewing library. These are dual interfaces for
 * attribute and arc entities, a creatable image coclass, and an event dispinterface with matching
 * delegates. None of these types has a managed body; every call goes through the runtime's COM
 * interop layer to the native library. IAttrib extends IAttDef, which extends IText, and IArc
 * extends ICircle, and each of them redeclares inherited members so that its own vtable carries
 * them. HPGLImageClass lets code create the native object directly, while IArcEvents is called
 * back only through IDispatch by dispatch ID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CADViewLib
{

    /// <summary>
    /// The Guid is the interface ID used in QueryInterface, so it must match the type library. A
    /// ComImport interface gets vtable slots only for members declared in itself, which is why the
    /// inherited members are redeclared with new. Their order here is the slot order, and
    /// reordering them would call the wrong native method.
    /// </summary>
    [ComImport]
    [Guid("0A030DB7-0F3A-49B6-BB13-C8694983B43D")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IAttrib : CADViewLib.IAttDef
    {
        /// <summary>
        /// The returned BSTR is turned into a managed string by the marshaler, which also frees the
        /// native copy.
        /// </summary>
        [DispId(202)]
        [return: MarshalAs(UnmanagedType.BStr)]
        new string EntName();
        /// <summary>
        /// The entity crosses as a COM interface pointer, so the argument must be an object that
        /// can be marshaled as the Entity interface.
        /// </summary>
        [DispId(203)]
        new void AddEntity([In, MarshalAs(UnmanagedType.Interface)] Entity AEntity);
        [DispId(204)]
        new void CreateEntity();
        [DispId(205)]
        new void FreeEntity();
        [DispId(206)]
        new bool GetBoxPoints([In] bool Full);
        [DispId(207)]
        new double GetThickness();
        [DispId(221)]
        new void SetLType([In, MarshalAs(UnmanagedType.Interface)] Entity Value);
        [DispId(222)]
        new void SetLWeight([In] int Value);
        [DispId(224)]
        new void AssignEntity([In, MarshalAs(UnmanagedType.Interface)] Entity Source);
        [DispId(302)]
        new void DoNewText([In, MarshalAs(UnmanagedType.BStr)] string ANewText);
        /// <summary>
        /// Because both points are [In, Out] ref, the native call can write back into the caller's
        /// Base and Start variables.
        /// </summary>
        [DispId(303)]
        new void GetBase([In] double AWidth, [In] double AHeight, [In, Out] ref tagFPoint Base, [In, Out] ref tagFPoint Start);
        /// <summary>
        /// MarshalAs Struct on an object parameter passes a VARIANT by reference, so the native
        /// side may replace the caller's value with a different variant.
        /// </summary>
        [DispId(301)]
        new void GetSHXMatrix([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Matrix);
    }


    /// <summary>
    /// IAttDef uses the same dispatch IDs as IAttrib, so a late-bound caller reaches the same
    /// member through either interface.
    /// </summary>
    [ComImport]
    [Guid("289F7051-0BAA-491E-99D4-F4AB2B8BFA44")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IAttDef : CADViewLib.IText
    {
        [DispId(202)]
        [return: MarshalAs(UnmanagedType.BStr)]
        new string EntName();

        [DispId(203)]
        new void AddEntity([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity AEntity);

        [DispId(204)]
        new void CreateEntity();

        [DispId(205)]
        new void FreeEntity();

        [DispId(206)]
        new bool GetBoxPoints([In] bool Full);

        [DispId(207)]
        new double GetThickness();

        [DispId(221)]
        new void SetLType([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity Value);

        [DispId(222)]
        new void SetLWeight([In] int Value);

        [DispId(224)]
        new void AssignEntity([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity Source);

        [DispId(302)]
        new void DoNewText([In, MarshalAs(UnmanagedType.BStr)] string ANewText);

        [DispId(303)]
        new void GetBase([In] double AWidth, [In] double AHeight, [In, Out] ref CADViewLib.tagFPoint Base, [In, Out] ref CADViewLib.tagFPoint Start);

        [DispId(301)]
        new void GetSHXMatrix([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Matrix);
    }


    /// <summary>
    /// FCanCreate lets new HPGLImageClass() create the native object by this class ID.
    /// ClassInterfaceType.None means no extra class interface is generated, so callers work through
    /// the implemented interfaces. ComSourceInterfaces takes a null-separated list ended by two
    /// nulls, and here it names IDXFImageEvents as the event source behind IDXFImageEvents_Event.
    /// </summary>
    [ComImport]
    [Guid("6C8CABDD-C63B-408B-B2B0-4C60E3BA1C70")]
    [ComSourceInterfaces("CADViewLib.IDXFImageEvents\0\0")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class HPGLImageClass : IHPGLImage, HPGLImage, IDXFImageEvents_Event
    {
        /// <summary>
        /// InternalCall extern methods have no managed body; the runtime routes each call to the
        /// COM object behind this instance.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(200)]
        public virtual extern double AbsHeight();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(202)]
        public virtual extern double AbsWidth();

        /// <summary>
        /// AScale and Rotation are passed alongside the position, and Rotation crosses as a 32-bit
        /// float rather than a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(204)]
        public virtual extern void AddScaledDXF([In, MarshalAs(UnmanagedType.Interface)] DXFImage ACADFile, [In, MarshalAs(UnmanagedType.BStr)] string AName, [In] ref tagFPoint APos, [In] ref tagFPoint AScale, [In] float Rotation);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(205)]
        public virtual extern void AssignImage([In, MarshalAs(UnmanagedType.IDispatch)] object Source);

        /// <summary>
        /// FileName is marshaled as a BSTR and the width and height as 32-bit integers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(206)]
        public virtual extern void ExportToMetafile([In, MarshalAs(UnmanagedType.BStr)] string FileName, [In] int AWidth, [In] int AHeight);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(207)]
        public virtual extern void GetExtents();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(208)]
        public virtual extern CADViewLib.tagFPoint GetCADCoords([In] double AXScaled, [In] double AYScaled);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(209)]
        public virtual extern CADViewLib.TxPoint GetPoint([In] ref CADViewLib.tagFPoint P);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(210)]
        public virtual extern CADViewLib.tagFPoint GetRealImagePoint([In] CADViewLib.tagFPoint P);

        /// <summary>
        /// HeadVarAsInteger, HeadVarAsFloat and HeadVarAsstring take the same name and code pair
        /// and differ only in the type they return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(211)]
        public virtual extern int HeadVarAsInteger([In, MarshalAs(UnmanagedType.BStr)] string AName, [In] int ACode);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(212)]
        public virtual extern double HeadVarAsFloat([In, MarshalAs(UnmanagedType.BStr)] string AName, [In] int ACode);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(213)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string HeadVarAsstring([In, MarshalAs(UnmanagedType.BStr)] string AName, [In] int ACode);

        /// <summary>
        /// OLE_HANDLE arguments are declared as 32-bit int, so handles are passed as plain
        /// integers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(214)]
        public virtual extern void LoadFromClipboardFormat([In] ushort Fmt, [In][ComAliasName("stdole.OLE_HANDLE")] int Data, [In][ComAliasName("stdole.OLE_HANDLE")] int Pal);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(215)]
        public virtual extern void LoadFromFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);

        /// <summary>
        /// FHidden hides this member from type-library browsers, but it is still callable from
        /// code.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(216)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void LoadFromStream([In][ComAliasName("stdole.OLE_HANDLE")] int hStream);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(217)]
        public virtual extern void ResetDrawingBox();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(218)]
        public virtual extern void Rotate([In] CADViewLib.TxAxes Axis, [In] double Angle);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(219)]
        public virtual extern void RotDefault();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(220)]
        public virtual extern void RotToView([In] CADViewLib.TxDXFViewDirection A3DView);

        /// <summary>
        /// All three parameters are ref, so the native call receives pointers to the caller's own
        /// variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(221)]
        public virtual extern void SaveToClipboardFormat([In] ref ushort Fmt, [In][ComAliasName("stdole.OLE_HANDLE")] ref int Data, [In][ComAliasName("stdole.OLE_HANDLE")] ref int Pal);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(222)]
        public virtual extern void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);

        /// <summary>
        /// SaveToStream is hidden like LoadFromStream and takes the stream as a 32-bit OLE_HANDLE.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(223)]
        public virtual extern void SaveToStream([In][ComAliasName("stdole.OLE_HANDLE")] int Stream);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(224)]
        public virtual extern void SetExtentsParameters([In] CADViewLib.tagFRectLong ARect, [In] bool AIs3DExtents);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(258)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CADViewLib.Converter Converter();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(230)]
        public virtual extern void FreeImage();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(261)]
        public virtual extern void CreateImage();

        /// <summary>
        /// SpecialName with a get_ prefix marks this as the accessor of an indexed property. C#
        /// still sees it as a method, so callers write get_Blocks(index).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(226)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CADViewLib.Block get_Blocks([In] int Index);

        /// <summary>
        /// The IUnknown marshaling hands the stream object over as a raw COM pointer, and
        /// LoadFromIStream takes the same kind of object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(201)]
        public virtual extern void SaveToIStream([In, MarshalAs(UnmanagedType.IUnknown)] object Stream);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(262)]
        public virtual extern void LoadFromIStream([In, MarshalAs(UnmanagedType.IUnknown)] object Stream);

        /// <summary>
        /// DC is a device-context handle passed as an int, and both rectangles are passed by
        /// reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(263)]
        public virtual extern void DrawRect([In][ComAliasName("stdole.OLE_HANDLE")] int DC, [In] ref CADViewLib.tagFRectLong SourceRect, [In] ref CADViewLib.TxRectLong DestRect);

        /// <summary>
        /// The IntPtr crosses without marshaling, so the caller owns what it points to and must
        /// keep it valid for the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(265)]
        public virtual extern void SetClippingRect([In] IntPtr Value);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(268)]
        public virtual extern void StopLoading();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(269)]
        public virtual extern void RefreshCurrentLayout();

        /// <summary>
        /// AddScaledDXFEx takes the same arguments as AddScaledDXF but returns the resulting Insert
        /// as an interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(270)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CADViewLib.Insert AddScaledDXFEx([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.DXFImage ACADFile, [In, MarshalAs(UnmanagedType.BStr)] string AName, [In] ref CADViewLib.tagFPoint APos, [In] ref CADViewLib.tagFPoint AScale, [In] float Rotation);

        /// <summary>
        /// The OLE_COLOR result comes back as an unsigned 32-bit value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(272)]
        [return: ComAliasName("stdole.OLE_COLOR")]
        public virtual extern uint GetEntityColor([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity AEntity, [In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Insert AInsert);

        /// <summary>
        /// get_Lauouts is an indexed accessor of the same shape as get_Blocks, returning a Layout
        /// for Index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(274)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CADViewLib.Layout get_Lauouts([In] int Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(279)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        public virtual extern void Draw([In][ComAliasName("stdole.OLE_HANDLE")] int DC, [In] ref CADViewLib.TxRectLong Rect);

        /// <summary>
        /// The FHidden and FNonBrowsable flags keep this accessor out of member listings in tools,
        /// but it can still be called.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(280)]
        [SpecialName]
        [TypeLibFunc(TypeLibFuncFlags.FHidden | TypeLibFuncFlags.FNonBrowsable)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CADViewLib.DXFImage get_Items([In] int Index);
    }

    /// <summary>
    /// IArc is the arc entity interface on top of ICircle. As with IAttrib, every member it carries
    /// is redeclared in vtable order, and the set includes Iterate, GetArea and several indexed
    /// point accessors.
    /// </summary>
    [ComImport]
    [Guid("DF84E86D-56CA-4010-BCFD-12E385D9B40D")]
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    public interface IArc : CADViewLib.ICircle
    {
        [DispId(202)]
        [return: MarshalAs(UnmanagedType.BStr)]
        new string EntName();

        [DispId(203)]
        new void AddEntity([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity AEntity);

        [DispId(204)]
        new void CreateEntity();

        [DispId(205)]
        new void FreeEntity();

        [DispId(206)]
        new bool GetBoxPoints([In] bool Full);

        [DispId(207)]
        new double GetThickness();

        [DispId(221)]
        new void SetLType([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity Value);

        [DispId(222)]
        new void SetLWeight([In] int Value);

        [DispId(224)]
        new void AssignEntity([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Entity Source);

        /// <summary>
        /// Iterate takes a Converter interface pointer as its only argument.
        /// </summary>
        [DispId(301)]
        new void Iterate([In, MarshalAs(UnmanagedType.Interface)] CADViewLib.Converter AConverter);

        [DispId(401)]
        new double GetArea();

        /// <summary>
        /// get_Arrows and set_Arrows share DispId 408, so through IDispatch they are the get and
        /// put halves of one indexed property.
        /// </summary>
        [DispId(408)]
        [SpecialName]
        new CADViewLib.tagFPoint get_Arrows([In] int Index);

        [DispId(408)]
        [SpecialName]
        new void set_Arrows([In] int Index, [In] CADViewLib.tagFPoint Value);

        [DispId(410)]
        [SpecialName]
        new CADViewLib.tagFPoint get_DottedPoints([In] int Index);

        [DispId(418)]
        [SpecialName]
        new CADViewLib.tagFPoint get_Points([In] int Index);

        /// <summary>
        /// The indexed accessor returns a TPolyFaceVertexIndexes struct by value for the given
        /// Index.
        /// </summary>
        [DispId(420)]
        [SpecialName]
        new CADViewLib.TPolyFaceVertexIndexes get_PolyFaceVertexIndexes([In] int Index);
    }

    /// <summary>
    /// IArcEvents is a pure dispinterface: the native source calls these members through
    /// IDispatch::Invoke by dispatch ID. The DispIds must match the source, but the declaration
    /// order does not matter.
    /// </summary>
    [ComImport]
    [Guid("393FDB33-7C66-4B31-A3C8-5B724F4C2B79")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IArcEvents
    {
        [DispId(201)]
        void OnDraw();

        /// <summary>
        /// The three coordinates arrive as separate doubles rather than as a point struct.
        /// </summary>
        [DispId(202)]
        void OnBoxPointProc([In] double X, [In] double Y, [In] double Z);

        /// <summary>
        /// The entity arrives as an IDispatch object, so the receiver must cast or late-bind it to
        /// use it.
        /// </summary>
        [DispId(203)]
        void OnIterate([In, MarshalAs(UnmanagedType.IDispatch)] object Entity);
    }

    /// <summary>
    /// These delegates mirror the IArcEvents methods one for one with the same parameters, and
    /// ComVisible(false) keeps them out of anything exported to COM.
    /// </summary>
    [ComVisible(false)]
    public delegate void IArcEvents_OnBoxPointProcEventHandler([In] double X, [In] double Y, [In] double Z);

    [ComVisible(false)]
    public delegate void IArcEvents_OnDrawEventHandler();

    /// <summary>
    /// The delegate's parameter keeps the IDispatch marshaling so that it matches OnIterate
    /// exactly.
    /// </summary>
    [ComVisible(false)]
    public delegate void IArcEvents_OnIterateEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object Entity);


}
