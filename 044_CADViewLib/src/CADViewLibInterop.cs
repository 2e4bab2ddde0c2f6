/*
 * Declares managed wrappers for a COM type library: three creatable coclasses (SVGImageClass,
 * SolidClass and SplineClass), two enums and one struct. Each class member is an extern stub
 * marked InternalCall with a DispId, so it has no managed body. The runtime's COM interop layer
 * forwards each call to the native object, converting arguments and results as each MarshalAs
 * attribute states, and turns a failing HRESULT into a managed exception. Types shared across the
 * wrappers, such as tagFPoint, Converter, Entity and DXFImage, tie the classes together: for
 * example, an image's Converter result can be handed to an entity's Iterate.
 */
namespace CADViewLib
{

    /// <summary>
    /// ComImport together with the Guid makes this class a proxy for a COM coclass, so constructing
    /// it with new asks COM to create the object registered under that CLSID, and every member call
    /// crosses into native code. ClassInterfaceType.None means no class interface is generated, so
    /// the object is reached only through the interfaces listed on the declaration. TypeLibType 2
    /// is the FCanCreate flag. The source-interface string is a null-separated list ended by a
    /// double null, and here it names one event interface, IDXFImageEvents, whose events are
    /// exposed through IDXFImageEvents_Event.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
[global::System.Runtime.InteropServices.GuidAttribute("21B3D391-5F0E-4782-AFDE-3712F0F4E64F")]
[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
[global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.IDXFImageEvents\0\0")]
[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
public class SVGImageClass : ISVGImage, SVGImage, IDXFImageEvents_Event
{
    
    /// <summary>
    /// Takes no arguments and returns a double marshaled as an 8-byte float (R8); the value comes
    /// entirely from the native object, so it depends only on that object's current state.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(200)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)]
    public virtual extern double AbsHeight();
    
    /// <summary>
    /// Companion to AbsHeight with the same R8 return. Its DispId is 202 rather than 201, because
    /// 201 belongs to SaveToIStream further down, so dispatch ids in this class follow the type
    /// library and not declaration order.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(202)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)]
    public virtual extern double AbsWidth();
    
    /// <summary>
    /// Passes another DXFImage as an interface pointer, a name as a BSTR, position and scale as
    /// tagFPoint by reference, and the rotation as a 4-byte float (R4), which is single precision
    /// unlike the doubles used elsewhere. It returns nothing; AddScaledDXFEx at DispId 270 takes
    /// the same parameters and also returns an Insert.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(204)]
    public virtual extern void AddScaledDXF([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] DXFImage ACADFile, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string AName, [global::System.Runtime.InteropServices.InAttribute()] ref tagFPoint APos, [global::System.Runtime.InteropServices.InAttribute()] ref tagFPoint AScale, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R4)] float Rotation);
    
    /// <summary>
    /// Source is marshaled as IDispatch, so whatever object is passed must be exposable to COM
    /// through IDispatch. The parameter is typed object and not a specific interface, so the
    /// compiler does not check the argument's type.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(205)]
    public virtual extern void AssignImage([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)] object Source);
    
    /// <summary>
    /// FileName travels as a BSTR, and the width and height as 32-bit signed integers (I4), so
    /// negative values are representable and reach the native side unchanged.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(206)]
    public virtual extern void ExportToMetafile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int AWidth, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int AHeight);
    
    /// <summary>
    /// Takes and returns nothing, so any effect stays inside the native object rather than being
    /// handed back here.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(207)]
    public virtual extern void GetExtents();
    
    /// <summary>
    /// Takes two separate doubles by value and returns a tagFPoint struct, unlike GetPoint, which
    /// takes a point struct as its input.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(208)]
    public virtual extern tagFPoint GetCADCoords([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)] double AXScaled, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)] double AYScaled);
    
    /// <summary>
    /// P is a tagFPoint passed by reference and marked [In], so the native side receives its
    /// address, while the result is a different struct type, TxPoint.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(209)]
    public virtual extern TxPoint GetPoint([global::System.Runtime.InteropServices.InAttribute()] ref tagFPoint P);
    
    /// <summary>
    /// Takes and returns tagFPoint by value, so the caller's point is copied into the call and the
    /// result arrives as a new struct.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(210)]
    public virtual extern tagFPoint GetRealImagePoint([global::System.Runtime.InteropServices.InAttribute()] tagFPoint P);
    
    /// <summary>
    /// One of three lookups sharing the same (AName, ACode) signature that differ only in return
    /// marshaling: I4 here, R8 in HeadVarAsFloat and BStr in HeadVarAsstring. The caller picks the
    /// method whose return type matches the value it expects.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(211)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)]
    public virtual extern int HeadVarAsInteger([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string AName, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int ACode);
    
    /// <summary>
    /// Same name and code arguments as HeadVarAsInteger, with the result returned as an 8-byte
    /// double (R8).
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(212)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)]
    public virtual extern double HeadVarAsFloat([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string AName, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int ACode);
    
    /// <summary>
    /// The returned BSTR is converted by the marshaler into a managed string and the native copy is
    /// freed, so callers receive an ordinary string and release nothing themselves.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(213)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
    public virtual extern string HeadVarAsstring([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string AName, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int ACode);
    
    /// <summary>
    /// Fmt is an unsigned 16-bit value (U2), and Data and Pal are OLE_HANDLE values carried as
    /// 32-bit integers. SaveToClipboardFormat at DispId 221 uses the same three parameters, but by
    /// reference.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(214)]
    public virtual extern void LoadFromClipboardFormat([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U2)] ushort Fmt, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Data, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Pal);
    
    /// <summary>
    /// The path travels as a BSTR. With no return value, a failure surfaces only as the exception
    /// the interop layer raises for a failing HRESULT.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(215)]
    public virtual extern void LoadFromFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);
    
    /// <summary>
    /// TypeLibFunc 64 is the FHidden flag, which hides the member from type-library browsers but
    /// still lets it be called. The stream is passed as an OLE_HANDLE 32-bit integer, whereas
    /// LoadFromIStream at DispId 262 takes an IUnknown object instead.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(216)]
    [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
    public virtual extern void LoadFromStream([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int hStream);
    
    /// <summary>
    /// Parameterless and without a result; it is called only for its effect on the native object.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(217)]
    public virtual extern void ResetDrawingBox();
    
    /// <summary>
    /// Axis is an enum marshaled as a 16-bit integer (I2), so only values that fit in a short reach
    /// the native side intact; Angle is a double. RotDefault and RotToView sit on the adjacent
    /// DispIds 219 and 220.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(218)]
    public virtual extern void Rotate([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I2)] TxAxes Axis, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)] double Angle);
    
    /// <summary>
    /// Takes no arguments and returns nothing.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(219)]
    public virtual extern void RotDefault();
    
    /// <summary>
    /// A3DView is marshaled the same way as Rotate's axis, as a 16-bit integer (I2).
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(220)]
    public virtual extern void RotToView([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I2)] TxDXFViewDirection A3DView);
    
    /// <summary>
    /// All three parameters are ref, so the native side receives their addresses rather than
    /// copies. Their types mirror LoadFromClipboardFormat: an unsigned 16-bit format and two 32-bit
    /// OLE_HANDLE values.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(221)]
    public virtual extern void SaveToClipboardFormat([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U2)] ref ushort Fmt, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] ref int Data, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] ref int Pal);
    
    /// <summary>
    /// Counterpart of LoadFromFile, with the same single BSTR path parameter and no result.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(222)]
    public virtual extern void SaveToFile([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName);
    
    /// <summary>
    /// Hidden like LoadFromStream (TypeLibFunc 64), and it likewise takes the stream as a 32-bit
    /// OLE_HANDLE. SaveToIStream at DispId 201 is the variant that takes an IUnknown object.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(223)]
    [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
    public virtual extern void SaveToStream([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Stream);
    
    /// <summary>
    /// ARect is passed by value here, not by reference as in DrawRect. The flag is marshaled as a
    /// one-byte boolean (U1), so true becomes 1 and false becomes 0 on the native side.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(224)]
    public virtual extern void SetExtentsParameters([global::System.Runtime.InteropServices.InAttribute()] tagFRectLong ARect, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool AIs3DExtents);
    
    /// <summary>
    /// Returns an interface pointer wrapped as a Converter. SolidClass.Iterate and
    /// SplineClass.Iterate accept this same type, so an object obtained here can be passed to them.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(258)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
    public virtual extern Converter Converter();
    
    /// <summary>
    /// Parameterless with no result, on DispId 230; CreateImage uses DispId 261.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(230)]
    public virtual extern void FreeImage();
    
    /// <summary>
    /// Takes no arguments and returns nothing.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(261)]
    public virtual extern void CreateImage();
    
    /// <summary>
    /// The get_ prefix with an Index argument is the shape of an indexed COM property getter. The
    /// index is a 32-bit integer and the result a Block interface pointer; the managed stub does no
    /// range checking, so valid indexes are decided natively.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(226)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
    public virtual extern Block get_Blocks([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Stream is marshaled as IUnknown, so any COM-visible object can be passed, and it arrives
    /// natively as a bare IUnknown pointer. Compare SaveToStream, which takes a 32-bit handle
    /// instead.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(201)]
    public virtual extern void SaveToIStream([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)] object Stream);
    
    /// <summary>
    /// Same IUnknown marshaling as SaveToIStream; this is the loading counterpart on DispId 262.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(262)]
    public virtual extern void LoadFromIStream([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)] object Stream);
    
    /// <summary>
    /// DC goes as a 32-bit OLE_HANDLE. The source rectangle is a tagFRectLong and the destination a
    /// TxRectLong, both by reference, so one call mixes two different rectangle struct types.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(263)]
    public virtual extern void DrawRect([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int DC, [global::System.Runtime.InteropServices.InAttribute()] ref tagFRectLong SourceRect, [global::System.Runtime.InteropServices.InAttribute()] ref TxRectLong DestRect);
    
    /// <summary>
    /// Value is an IntPtr marshaled as SysUInt, so it keeps the platform's pointer width, unlike
    /// the OLE_HANDLE parameters, which are fixed at 32 bits.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(265)]
    public virtual extern void SetClippingRect([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.SysUInt)] System.IntPtr Value);
    
    /// <summary>
    /// Parameterless and returns nothing.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(268)]
    public virtual extern void StopLoading();
    
    /// <summary>
    /// Takes no arguments and returns nothing; it sits on DispId 269, between StopLoading and
    /// AddScaledDXFEx.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(269)]
    public virtual extern void RefreshCurrentLayout();
    
    /// <summary>
    /// Takes exactly the same parameters and marshaling as AddScaledDXF, including the
    /// single-precision R4 rotation, but it returns an Insert interface pointer, which AddScaledDXF
    /// does not.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(270)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
    public virtual extern Insert AddScaledDXFEx([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] DXFImage ACADFile, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string AName, [global::System.Runtime.InteropServices.InAttribute()] ref tagFPoint APos, [global::System.Runtime.InteropServices.InAttribute()] ref tagFPoint AScale, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R4)] float Rotation);
    
    /// <summary>
    /// The result is an OLE_COLOR carried as an unsigned 32-bit integer (U4); in a plain OLE_COLOR
    /// RGB value the low byte is red, so pure red reads as 255. Both arguments are interface
    /// pointers, an Entity and an Insert.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(272)]
    [return: global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_COLOR")]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U4)]
    public virtual extern uint GetEntityColor([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Insert AInsert);
    
    /// <summary>
    /// Indexed getter returning a Layout interface for a 32-bit index. Callers must use the member
    /// name exactly as it is declared here.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(274)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
    public virtual extern Layout get_Lauouts([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Hidden by TypeLibFunc 64, like the stream methods. DC is a 32-bit OLE_HANDLE and Rect is a
    /// TxRectLong passed by reference; DrawRect differs by also taking a source rectangle.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(279)]
    [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(64)))]
    public virtual extern void Draw([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_HANDLE")] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int DC, [global::System.Runtime.InteropServices.InAttribute()] ref TxRectLong Rect);
    
    /// <summary>
    /// TypeLibFunc 1088 is FNonBrowsable (1024) plus FHidden (64). It returns a DXFImage interface
    /// for each index, the same type that AddScaledDXF and AddScaledDXFEx accept.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(280)]
    [global::System.Runtime.InteropServices.TypeLibFuncAttribute(((short)(1088)))]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
    public virtual extern DXFImage get_Items([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
}

    /// <summary>
    /// A coclass proxy built the same way as SVGImageClass, with its own CLSID and ICADLineEvents
    /// as its only event source. Its entity members use the same DispIds 202 to 224 as SplineClass,
    /// while Iterate uses 303 here and 301 there.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
[global::System.Runtime.InteropServices.GuidAttribute("0485D63F-ADF8-4E95-BB95-DEE9D0F398C1")]
[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
[global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.ICADLineEvents\0\0")]
[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
public class SolidClass : ISolid, Solid, ICADLineEvents_Event
{
    
    /// <summary>
    /// The BSTR result is converted into a managed string by the marshaler.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(202)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
    public virtual extern string EntName();
    
    /// <summary>
    /// Takes another Entity as an interface pointer; SetLType and AssignEntity take the same Entity
    /// type.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(203)]
    public virtual extern void AddEntity([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
    
    /// <summary>
    /// Takes no arguments and returns nothing, on DispId 204.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(204)]
    public virtual extern void CreateEntity();
    
    /// <summary>
    /// Parameterless with no result, on DispId 205.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(205)]
    public virtual extern void FreeEntity();
    
    /// <summary>
    /// Both the Full argument and the result are one-byte booleans (U1), so each travels as a
    /// single byte in which 1 is true and 0 is false.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(206)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual extern bool GetBoxPoints([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool Full);
    
    /// <summary>
    /// Returns an 8-byte double (R8) read from the native object.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(207)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)]
    public virtual extern double GetThickness();
    
    /// <summary>
    /// Value is an Entity interface pointer, so any object exposing Entity can be passed.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(221)]
    public virtual extern void SetLType([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
    
    /// <summary>
    /// Value is a 32-bit signed integer (I4).
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(222)]
    public virtual extern void SetLWeight([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Value);
    
    /// <summary>
    /// Source is an Entity interface pointer, unlike SVGImageClass.AssignImage, which takes an
    /// IDispatch object.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(224)]
    public virtual extern void AssignEntity([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
    
    /// <summary>
    /// Receives a Converter interface, the same type that SVGImageClass.Converter returns, so a
    /// converter obtained from an image can be passed in. Its DispId of 303 differs from
    /// SplineClass's 301, so late-bound calls by id must use each class's own value.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(303)]
    public virtual extern void Iterate([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Converter AConverter);
}

    /// <summary>
    /// A coclass proxy constructed the same way as the other two, with IPolylineEvents as its event
    /// source. After the entity members it shares with SolidClass, it adds area, indexed point
    /// getters and spline counts in the 400 and 500 DispId ranges.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImportAttribute()]
[global::System.Runtime.InteropServices.GuidAttribute("5B146E05-60CB-4EE4-8575-09514F1CB2BA")]
[global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
[global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("CADViewLib.IPolylineEvents\0\0")]
[global::System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(2)))]
public class SplineClass : ISpline, Spline, IPolylineEvents_Event
{
    
    /// <summary>
    /// Same signature and DispId as SolidClass.EntName; the BSTR result becomes a managed string.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(202)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
    public virtual extern string EntName();
    
    /// <summary>
    /// Takes an Entity interface pointer, like SolidClass.AddEntity.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(203)]
    public virtual extern void AddEntity([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);
    
    /// <summary>
    /// Takes no arguments and returns nothing.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(204)]
    public virtual extern void CreateEntity();
    
    /// <summary>
    /// Parameterless with no result.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(205)]
    public virtual extern void FreeEntity();
    
    /// <summary>
    /// The argument and the result are one-byte (U1) booleans, as in SolidClass.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(206)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U1)]
    public virtual extern bool GetBoxPoints([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.U1)] bool Full);
    
    /// <summary>
    /// Returns an 8-byte double (R8).
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(207)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)]
    public virtual extern double GetThickness();
    
    /// <summary>
    /// Value is an Entity interface pointer.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(221)]
    public virtual extern void SetLType([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);
    
    /// <summary>
    /// Value is a 32-bit signed integer (I4).
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(222)]
    public virtual extern void SetLWeight([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Value);
    
    /// <summary>
    /// Source is an Entity interface pointer, the same marshaling as SolidClass.AssignEntity.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(224)]
    public virtual extern void AssignEntity([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
    
    /// <summary>
    /// Takes a Converter interface, like SolidClass.Iterate, but on DispId 301 rather than 303.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(301)]
    public virtual extern void Iterate([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] Converter AConverter);
    
    /// <summary>
    /// Returns an 8-byte double (R8) computed by the native object.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(401)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.R8)]
    public virtual extern double GetArea();
    
    /// <summary>
    /// Getter half of an indexed property: it and set_Arrows below share DispId 408, which is how a
    /// COM property's get and put halves share one dispatch id. The tagFPoint result is marked
    /// UnmanagedType.Struct.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(408)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
    public virtual extern tagFPoint get_Arrows([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Writes the point at Index. Value is passed by value, so the caller's struct is copied and
    /// later changes to it do not reach the native side.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(408)]
    public virtual extern void set_Arrows([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)] tagFPoint Value);
    
    /// <summary>
    /// Only a getter is declared for DottedPoints, so this class offers no way to write it.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(410)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
    public virtual extern tagFPoint get_DottedPoints([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Read-only indexed getter; the managed stub does no range checking on Index, so valid indexes
    /// are decided natively.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(418)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
    public virtual extern tagFPoint get_Points([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Returns a TPolyFaceVertexIndexes struct of four ints per index; its sequential layout must
    /// match the native one for the fields to read correctly.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(420)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
    public virtual extern TPolyFaceVertexIndexes get_PolyFaceVertexIndexes([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Returns a 32-bit count named alongside get_ControlPoints at DispId 504; the index passed to
    /// that getter is not checked against this count on the managed side.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(501)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)]
    public virtual extern int ControlCount();
    
    /// <summary>
    /// Returns a 32-bit count named alongside get_FitPoints at DispId 506.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(502)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)]
    public virtual extern int FitCount();
    
    /// <summary>
    /// Indexed getter returning a tagFPoint marked UnmanagedType.Struct.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(504)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
    public virtual extern tagFPoint get_ControlPoints([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
    
    /// <summary>
    /// Indexed getter with the same marshaling as get_ControlPoints.
    /// </summary>
    [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
    [global::System.Runtime.InteropServices.DispIdAttribute(506)]
    [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
    public virtual extern tagFPoint get_FitPoints([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.I4)] int Index);
}

    /// <summary>
    /// The enum carries its own type-library GUID and uses the default int underlying type, so
    /// values cross COM as 32-bit integers.
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("00070CB0-3139-4505-B814-5290251EC1AD")]
public enum TDistanceUnits
{
    
    /// <summary>
    /// Zero is the enum's default value, so an unassigned TDistanceUnits field reads as duNone.
    /// </summary>
    duNone = 0,
    
    duInch = 1,
    
    duMM = 2,
}

    /// <summary>
    /// Values 0 to 23 are contiguous, followed by a single jump to 99, so code that uses a value as
    /// an array index or loop bound must not assume the range ends at 23.
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("8527ACF2-40BA-4731-8169-641EFF5FF3D3")]
public enum TEntityID
{
    
    /// <summary>
    /// Zero is the default value, so a fresh TEntityID variable reads as eidUnknown until it is
    /// assigned.
    /// </summary>
    eidUnknown = 0,
    
    eidTable = 1,
    
    eidBlock = 2,
    
    eidLType = 3,
    
    eidLayer = 4,
    
    eidVertex = 5,
    
    eidLine = 6,
    
    eidSolid = 7,
    
    eidCircle = 8,
    
    eidArc = 9,
    
    eidPolyline = 10,
    
    eidLWPolyline = 11,
    
    eidSpline = 12,
    
    eidInsert = 13,
    
    eidDimension = 14,
    
    eidText = 15,
    
    eidMText = 16,
    
    eidAttDef = 17,
    
    eidEllipse = 18,
    
    eidPoint = 19,
    
    eid3DFace = 20,
    
    eidHatch = 21,
    
    eidImageEnt = 22,
    
    eidAttrib = 23,
    
    /// <summary>
    /// TypeLibVar 128 is the FRestricted flag, which marks eidFlatPoly as restricted in the type
    /// library; it is the only member of this enum with that flag.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibVarAttribute(((short)(128)))]
    eidFlatPoly = 99,
}

    /// <summary>
    /// Sequential layout with Pack=4 keeps the four int fields in declaration order with no
    /// padding, 16 bytes in all, matching the struct that get_PolyFaceVertexIndexes returns from
    /// native code.
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("0FD3DE11-1A06-4912-AD00-39F9FAD9AB0F")]
[global::System.Runtime.InteropServices.StructLayoutAttribute(global::System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
public struct TPolyFaceVertexIndexes
{
    
    /// <summary>
    /// Public fields with no constructor or checks, so a default instance holds four zero indexes,
    /// and any value is accepted as written.
    /// </summary>
    public int PolyFaceVertexIndex1;
    
    public int PolyFaceVertexIndex2;
    
    public int PolyFaceVertexIndex3;
    
    public int PolyFaceVertexIndex4;
}
}
