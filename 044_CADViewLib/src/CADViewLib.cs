/*
 * Declares three COM-imported classes, CGMImageClass, CircleClass and ConverterClass, whose
 * members have no managed bodies. The runtime forwards each extern method marked InternalCall to
 * the COM object created from the class's Guid, and DispId sets the member's identifier for
 * late-bound IDispatch callers. MarshalAs and ComAliasName fix how values cross the boundary:
 * strings as BSTRs, objects as interface pointers, handles as int and colours as uint. Callers
 * walk a drawing by chaining calls: an image returns Converter, Block, Layout and Insert objects,
 * and a Converter returns Layer, Layout and Group objects.
 */
namespace CADViewLib
{

	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	/// <summary>
	/// Constructing this class with new creates the COM object whose CLSID is the Guid above.
	/// ClassInterface 0 means no class interface is generated, so callers go through ICGMImage or
	/// CGMImage. The ComSourceInterfaces string is a double-null-terminated list naming
	/// IDXFImageEvents as the event source, which IDXFImageEvents_Event exposes as .NET events.
	/// </summary>
	[ComImport, Guid("81E04C0D-1389-454A-AD0D-D0DADB8477CA"), TypeLibType((short)2), ClassInterface((short)0), ComSourceInterfaces("CADViewLib.IDXFImageEvents\0\0")]
	public class CGMImageClass : ICGMImage, CGMImage, IDXFImageEvents_Event
	{
		/// <summary>
		/// DispIds here run from 200 upward. Later ones are written in hex, so 0xd8 is 216 and
		/// directly follows 215 (LoadFromFile).
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(200)]
		public virtual extern double AbsHeight();

		[DispId(202), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern double AbsWidth();

		/// <summary>
		/// APos and AScale are passed by reference as tagFPoint structs. Rotation is a float,
		/// unlike the double angles used elsewhere. Nothing is returned; AddScaledDXFEx takes the
		/// same arguments and returns the created Insert.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(204)]
		public virtual extern void AddScaledDXF([In, MarshalAs(UnmanagedType.Interface)] DXFImage ACADFile, [In, MarshalAs(UnmanagedType.BStr)] string AName, [In] ref tagFPoint APos, [In] ref tagFPoint AScale, [In] float Rotation);

		[DispId(205), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void AssignImage([In, MarshalAs(UnmanagedType.IDispatch)] object Source);

		/// <summary>
		/// AWidth and AHeight are plain ints passed by value alongside the BSTR file name.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(206)]
		public virtual extern void ExportToMetafile([In, MarshalAs(UnmanagedType.BStr)] string FileName, [In] int AWidth, [In] int AHeight);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(207)]
		public virtual extern void GetExtents();

		[DispId(208), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern tagFPoint GetCADCoords([In] double AXScaled, [In] double AYScaled);

		[DispId(209), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern TxPoint GetPoint([In] ref tagFPoint P);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(210)]
		public virtual extern tagFPoint GetRealImagePoint([In] tagFPoint P);

		/// <summary>
		/// HeadVarAsInteger, HeadVarAsFloat and HeadVarAsstring take the same name-plus-code pair
		/// and differ only in the return marshaling: int, double, or BSTR converted to a managed
		/// string.
		/// </summary>
		[DispId(211), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int HeadVarAsInteger([In, MarshalAs(UnmanagedType.BStr)] string AName, [In] int ACode);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(212)]
		public virtual extern double HeadVarAsFloat([In, MarshalAs(UnmanagedType.BStr)] string AName, [In] int ACode);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(213)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string HeadVarAsstring([In, MarshalAs(UnmanagedType.BStr)] string AName, [In] int ACode);

		/// <summary>
		/// Data and Pal are OLE_HANDLE values carried as 32-bit ints, not IntPtr.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(214)]
		public virtual extern void LoadFromClipboardFormat([In] ushort Fmt, [In, ComAliasName("stdole.OLE_HANDLE")] int Data, [In, ComAliasName("stdole.OLE_HANDLE")] int Pal);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(215)]
		public virtual extern void LoadFromFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);

		/// <summary>
		/// TypeLibFunc 0x40 is FHidden, which hides this member from type-library browsers.
		/// LoadFromIStream takes the stream as an IUnknown object instead of a handle.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc((short)0x40), DispId(0xd8)]
		public virtual extern void LoadFromStream([In, ComAliasName("stdole.OLE_HANDLE")] int hStream);

		[DispId(0xd9), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ResetDrawingBox();

		[DispId(0xda), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Rotate([In] TxAxes Axis, [In] double Angle);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xdb)]
		public virtual extern void RotDefault();

		[DispId(220), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RotToView([In] TxDXFViewDirection A3DView);

		/// <summary>
		/// All three arguments are passed by reference, with the same int-for-handle convention as
		/// LoadFromClipboardFormat.
		/// </summary>
		[DispId(0xdd), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SaveToClipboardFormat([In] ref ushort Fmt, [In, ComAliasName("stdole.OLE_HANDLE")] ref int Data, [In, ComAliasName("stdole.OLE_HANDLE")] ref int Pal);

		[DispId(0xde), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);

		[DispId(0xdf), TypeLibFunc((short)0x40), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SaveToStream([In, ComAliasName("stdole.OLE_HANDLE")] int Stream);

		/// <summary>
		/// The bool is marshalled by COM interop's default rule, as a VARIANT_BOOL.
		/// </summary>
		[DispId(0xe0), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetExtentsParameters([In] tagFRectLong ARect, [In] bool AIs3DExtents);

		/// <summary>
		/// Returns the image's Converter interface, which leads to layers, layouts and sections.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(258)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Converter Converter();

		[DispId(230), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FreeImage();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(261)]
		public virtual extern void CreateImage();

		/// <summary>
		/// SpecialName with the get_ prefix exposes this as an indexed Blocks property read by
		/// Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(226), SpecialName]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Block get_Blocks([In] int Index);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xc9)]
		public virtual extern void SaveToIStream([In, MarshalAs(UnmanagedType.IUnknown)] object Stream);

		[DispId(0x106), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void LoadFromIStream([In, MarshalAs(UnmanagedType.IUnknown)] object Stream);

		/// <summary>
		/// SourceRect is a float-based tagFRectLong and DestRect an integer TxRectLong, both passed
		/// by reference. DC is a device-context handle carried as an int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x107)]
		public virtual extern void DrawRect([In, ComAliasName("stdole.OLE_HANDLE")] int DC, [In] ref tagFRectLong SourceRect, [In] ref TxRectLong DestRect);

		/// <summary>
		/// Value is a native-sized integer, so its width follows the process bitness, unlike the
		/// 32-bit OLE_HANDLE parameters.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x109)]
		public virtual extern void SetClippingRect([In] nint Value);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x10c)]
		public virtual extern void StopLoading();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x10d)]
		public virtual extern void RefreshCurrentLayout();

		[DispId(270), MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Insert AddScaledDXFEx([In, MarshalAs(UnmanagedType.Interface)] DXFImage ACADFile, [In, MarshalAs(UnmanagedType.BStr)] string AName, [In] ref tagFPoint APos, [In] ref tagFPoint AScale, [In] float Rotation);

		/// <summary>
		/// The ComAliasName marks the uint result as an OLE_COLOR. Both the entity and the insert
		/// cross as interface pointers.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x110)]
		[return: ComAliasName("stdole.OLE_COLOR")]
		public virtual extern uint GetEntityColor([In, MarshalAs(UnmanagedType.Interface)] Entity AEntity, [In, MarshalAs(UnmanagedType.Interface)] Insert AInsert);

		/// <summary>
		/// Indexed property accessor whose name is used as it stands; it returns a Layout interface
		/// for Index.
		/// </summary>
		[DispId(0x112), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Layout get_Lauouts([In] int Index);

		/// <summary>
		/// Hidden from browsers by FHidden (0x40). It uses the same int DC convention as DrawRect
		/// but takes only a destination rectangle.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x117), TypeLibFunc((short)0x40)]
		public virtual extern void Draw([In, ComAliasName("stdole.OLE_HANDLE")] int DC, [In] ref TxRectLong Rect);

		/// <summary>
		/// TypeLibFunc 0x440 combines FHidden and FNonBrowsable. The accessor yields a DXFImage for
		/// Index.
		/// </summary>
		[TypeLibFunc((short)0x440), DispId(280), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern DXFImage get_Items([In] int Index);
	}

	/// <summary>
	/// Created from its own CLSID. ICircleEvents, named in ComSourceInterfaces, supplies the events
	/// that ICircleEvents_Event exposes.
	/// </summary>
	[ComImport, Guid("6DC41322-674E-4735-9E07-7CBF25EB1FE4"), ClassInterface((short)0), TypeLibType((short)2), ComSourceInterfaces("CADViewLib.ICircleEvents\0\0")]
	public class CircleClass : ICircle, Circle, ICircleEvents_Event
	{
		/// <summary>
		/// The entity name comes back as a BSTR, converted to a managed string.
		/// </summary>
		[DispId(0xca), MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string EntName();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xcb)]
		public virtual extern void AddEntity([In, MarshalAs(UnmanagedType.Interface)] Entity AEntity);

		[DispId(0xcc), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void CreateEntity();

		[DispId(0xcd), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FreeEntity();

		/// <summary>
		/// Full and the result are both bools, marshalled by default as VARIANT_BOOL.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xce)]
		public virtual extern bool GetBoxPoints([In] bool Full);

		[DispId(0xcf), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern double GetThickness();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xdd)]
		public virtual extern void SetLType([In, MarshalAs(UnmanagedType.Interface)] Entity Value);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xde)]
		public virtual extern void SetLWeight([In] int Value);

		[DispId(0xe0), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void AssignEntity([In, MarshalAs(UnmanagedType.Interface)] Entity Source);

		/// <summary>
		/// Takes the Converter to iterate with, the same interface CGMImageClass.Converter returns.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x12d)]
		public virtual extern void Iterate([In, MarshalAs(UnmanagedType.Interface)] Converter AConverter);

		[DispId(0x191), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern double GetArea();

		/// <summary>
		/// get_Arrows and set_Arrows share DispId 0x198, so together they form one indexed
		/// read/write Arrows property; DottedPoints and Points have only getters.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(0x198), SpecialName]
		public virtual extern tagFPoint get_Arrows([In] int Index);

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x198)]
		public virtual extern void set_Arrows([In] int Index, [In] tagFPoint Value);

		[SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(410)]
		public virtual extern tagFPoint get_DottedPoints([In] int Index);

		[DispId(0x1a2), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
		public virtual extern tagFPoint get_Points([In] int Index);

		/// <summary>
		/// Returns the TPolyFaceVertexIndexes struct by value for Index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(420)]
		public virtual extern TPolyFaceVertexIndexes get_PolyFaceVertexIndexes([In] int Index);
	}

	/// <summary>
	/// Created from its CLSID. IConverterEvents, named in ComSourceInterfaces, is the event source
	/// that IConverterEvents_Event exposes.
	/// </summary>
	[ClassInterface((short)0), TypeLibType((short)2), ComImport, ComSourceInterfaces("CADViewLib.IConverterEvents\0\0"), Guid("973604F0-D907-4656-BD20-B05E7F6C206C")]
	public class ConverterClass : IConverter, Converter, IConverterEvents_Event
	{
		[DispId(202), MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Count();

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(205)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Layer get_Layers([In] int Index);

		/// <summary>
		/// The name crosses as a BSTR, and the match comes back as a Layer interface pointer.
		/// </summary>
		[DispId(207), MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Layer LayerByName([In, MarshalAs(UnmanagedType.BStr)] string AName);

		/// <summary>
		/// S is in/out, so the COM side can both read and replace the caller's string. DoClear and
		/// IncludeUnused travel as bools.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(208)]
		public virtual extern void GetLayerNames([In, Out, MarshalAs(UnmanagedType.BStr)] ref string S, [In] bool DoClear, [In] bool IncludeUnused);

		[SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(203)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Layout get_Layouts([In] int Index);

		/// <summary>
		/// Indexed by the TxConvSection enum rather than an int; paired with set_Sections under the
		/// same DispId 211 to form a read/write Sections property.
		/// </summary>
		[SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(211)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Group get_Sections([In] TxConvSection Index);

		[SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(211)]
		public virtual extern void set_Sections([In] TxConvSection Index, [In, MarshalAs(UnmanagedType.Interface)] Group Value);

		/// <summary>
		/// Converts an int to a colour returned as a uint tagged OLE_COLOR, the same convention as
		/// CGMImageClass.GetEntityColor.
		/// </summary>
		[DispId(0xd5), MethodImpl(MethodImplOptions.InternalCall)]
		[return: ComAliasName("stdole.OLE_COLOR")]
		public virtual extern uint IntToColor([In] int Value);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(0xd6)]
		public virtual extern void Loads([In, MarshalAs(UnmanagedType.Interface)] Entity E);
	}
}
