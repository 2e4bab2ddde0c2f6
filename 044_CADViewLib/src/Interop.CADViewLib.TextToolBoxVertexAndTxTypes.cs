/*
 * Declares the managed side of a COM type library: three creatable COM classes, TextClass,
 * ToolBoxClass and VertexClass, plus the enums and fixed-layout structs that cross the boundary
 * with them. No member has a managed body. Each extern method is forwarded by the runtime to the
 * underlying COM object, and the marshalling attributes decide how strings, interface pointers,
 * variants and structs are converted on the way. The rectangle structs are unions: two field views
 * share the same bytes, so writing through one view changes what the other reads. Enum values are
 * the integers the COM side receives, so renumbering a member changes its meaning across the
 * boundary.
 */
namespace CADViewLib
{

    /// <summary>
    /// ComImport with FCanCreate lets `new TextClass()` ask COM for an instance of the class
    /// registered under this Guid; it throws a COMException when no class is registered there.
    /// ComSourceInterfaces names ITextEvents as the outgoing interface, and ITextEvents_Event in
    /// the base list exposes it as .NET events that subscribers attach with +=.
    /// </summary>
    [System.Runtime.InteropServices.Guid("F91F7C6D-CC11-4B15-A6E7-380ED392CD4B")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ComSourceInterfaces("CADViewLib.ITextEvents\0\0")]
    public class TextClass : IText, Text, ITextEvents_Event
    {

        /// <summary>
        /// The returned BSTR is converted to a .NET string, and the runtime releases the native
        /// copy. DispIds 202 to 224 here match the same-named members of VertexClass one for one.
        /// </summary>
        [System.Runtime.InteropServices.DispId(202)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern string EntName();

        /// <summary>
        /// AEntity crosses as a COM interface pointer rather than as a copy of the object, so the
        /// COM side works on the caller's entity.
        /// </summary>
        [System.Runtime.InteropServices.DispId(203)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);

        [System.Runtime.InteropServices.DispId(204)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void CreateEntity();

        [System.Runtime.InteropServices.DispId(205)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void FreeEntity();

        /// <summary>
        /// Full and the result cross as COM booleans, which the runtime converts to and from the
        /// managed bool.
        /// </summary>
        [System.Runtime.InteropServices.DispId(206)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.In()] bool Full);

        [System.Runtime.InteropServices.DispId(207)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double GetThickness();

        /// <summary>
        /// Unlike SetLWeight, the line type is passed as an Entity interface, not as a name or a
        /// number.
        /// </summary>
        [System.Runtime.InteropServices.DispId(221)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetLType([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);

        [System.Runtime.InteropServices.DispId(222)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.In()] int Value);

        [System.Runtime.InteropServices.DispId(224)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);

        /// <summary>
        /// ANewText is marshalled to a BSTR allocated for the duration of the call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(302)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void DoNewText([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string ANewText);

        /// <summary>
        /// Base and Start are [In][Out] by ref, so C# requires both to be assigned before the call;
        /// `new tagFPoint()` (all zeros) is enough. Whatever the COM side writes is copied back
        /// into the caller's variables when the call returns.
        /// </summary>
        [System.Runtime.InteropServices.DispId(303)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void GetBase([System.Runtime.InteropServices.In()] double AWidth, [System.Runtime.InteropServices.In()] double AHeight, [System.Runtime.InteropServices.In()][System.Runtime.InteropServices.Out()] ref tagFPoint Base, [System.Runtime.InteropServices.In()][System.Runtime.InteropServices.Out()] ref tagFPoint Start);

        /// <summary>
        /// Matrix crosses as a VARIANT in both directions: the caller's value goes in and the value
        /// the COM side stores comes back, possibly of a different runtime type, so check its type
        /// before casting. Dispatch uses DispId 301, not this member's position after 302 and 303.
        /// </summary>
        [System.Runtime.InteropServices.DispId(301)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void GetSHXMatrix([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.Out()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] ref object Matrix);
    }

    /// <summary>
    /// Creatable the same way as TextClass; its events come through IToolBoxEvents_Event.
    /// </summary>
    [System.Runtime.InteropServices.Guid("DB1C10AC-3DF1-47B8-8D8A-F370372DF9ED")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ComSourceInterfaces("CADViewLib.IToolBoxEvents\0\0")]
    public class ToolBoxClass : IToolBox, ToolBox, IToolBoxEvents_Event
    {

        [System.Runtime.InteropServices.DispId(204)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Dock();

        [System.Runtime.InteropServices.DispId(205)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void UnDock();

        /// <summary>
        /// The enum crosses as its underlying integer; for example, TxToolButton.tbCopyEMF arrives
        /// as 15.
        /// </summary>
        [System.Runtime.InteropServices.DispId(210)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ItemClick([System.Runtime.InteropServices.In()] TxToolButton ToolButton);
    }

    /// <summary>
    /// Every enum below carries a type-library Guid, and its numeric values are what the COM side
    /// compares against.
    /// </summary>
    [System.Runtime.InteropServices.Guid("5C99E521-75EC-41D9-B6EB-0E8B36FCB7D6")]
    public enum TxActiveFormBorderStyle
    {

        afbNone = 0,

        afbSingle = 1,

        afbSunken = 2,

        afbRaised = 3,
    }

    /// <summary>
    /// Values run 0 to 7 without gaps; taCenter takes 7 even though its prefix differs from the alx
    /// members.
    /// </summary>
    [System.Runtime.InteropServices.Guid("FA858856-6F47-43EB-8E5A-240985DEE399")]
    public enum TxAlign
    {

        alxNone = 0,

        alxTop = 1,

        alxBottom = 2,

        alxLeft = 3,

        alxRight = 4,

        alxClient = 5,

        alxCustom = 6,

        taCenter = 7,
    }

    [System.Runtime.InteropServices.Guid("5D5335C5-5F51-4AE8-B121-C7E8E7961ADE")]
    public enum TxAxes
    {

        axisX = 0,

        axisY = 1,

        axisZ = 2,
    }

    /// <summary>
    /// Numbering starts at 1, so default(TxCADClassID), which is 0, names no member and
    /// Enum.IsDefined returns false for it.
    /// </summary>
    [System.Runtime.InteropServices.Guid("F54470DF-E654-4F04-8721-4A631387BF93")]
    public enum TxCADClassID
    {

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ccidDXF = 1,

        ccidDWG = 2,

        ccidHPGL = 3,

        ccidSVG = 4,

        ccidCGM = 5,
    }

    /// <summary>
    /// The default value 0 is cs2D, so an unset field reads as 2D rather than csUndefined (2).
    /// </summary>
    [System.Runtime.InteropServices.Guid("23458B68-AF47-4C06-B0B9-57E663F42317")]
    public enum TxCADSpace
    {

        cs2D = 0,

        cs3D = 1,

        csUndefined = 2,
    }

    /// <summary>
    /// These are ordinals, not bit counts: cd24bit is 6 and cd32bit is 7, so a depth in bits has to
    /// be mapped explicitly, not cast.
    /// </summary>
    [System.Runtime.InteropServices.Guid("ED1231FE-6E35-45D8-A0B5-370ECB5D6EEE")]
    public enum TxColorDepth
    {

        cdDevice = 0,

        cd1bit = 1,

        cd4bit = 2,

        cd8bit = 3,

        cd15bit = 4,

        cd16bit = 5,

        cd24bit = 6,

        cd32bit = 7,

        cdCustom = 8,
    }

    /// <summary>
    /// The same value can mean different things in different enums: 0 is csTables here but cs2D in
    /// TxCADSpace.
    /// </summary>
    [System.Runtime.InteropServices.Guid("B7089557-B21A-42F3-B682-77959AAD84D8")]
    public enum TxConvSection
    {

        csTables = 0,

        csBlocks = 1,

        csEntities = 2,

        csLTypes = 3,

        csLayers = 4,

        csStyles = 5,

        csDimStyles = 6,

        csBlockRecords = 7,
    }

    [System.Runtime.InteropServices.Guid("01C3A525-D509-4DE2-AF71-664A8F3F6ECB")]
    public enum TxDXFDrawMode
    {

        dmNormal = 0,

        dmBlack = 1,

        dmGray = 2,

        dmZBuffer = 3,
    }

    /// <summary>
    /// The six axis views take 0 to 5 and the four isometric views take 6 to 9.
    /// </summary>
    [System.Runtime.InteropServices.Guid("FDDF9A53-C867-477B-9E02-157328099F4E")]
    public enum TxDXFViewDirection
    {

        vdTop = 0,

        vdBottom = 1,

        vdLeft = 2,

        vdRight = 3,

        vdFront = 4,

        vdBack = 5,

        vdSWIsometric = 6,

        vdSEIsometric = 7,

        vdNWIsometric = 8,

        vdNEIsometric = 9,
    }

    [System.Runtime.InteropServices.Guid("884C371E-3029-440E-8D73-D60B6C8A88F8")]
    public enum TxDragKind
    {

        dkxDrag = 0,

        dkxDock = 1,
    }

    [System.Runtime.InteropServices.Guid("8D6F915F-3A2F-424E-BC94-D6FA807D9127")]
    public enum TxDragMode
    {

        dmxManual = 0,

        dmxAutomatic = 1,
    }

    /// <summary>
    /// Three 8-byte doubles in sequence, 24 bytes, the same layout as tagFPoint; the two are still
    /// distinct C# types, so converting between them means copying X, Y and Z.
    /// </summary>
    [System.Runtime.InteropServices.Guid("C9F35952-C5B8-4A67-93F9-6B3E2AF57867")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct TxFPoint
    {

        /// <summary>
        /// The type library calls this field's type TxsgFloat; on the managed side it is a double.
        /// </summary>
        [System.Runtime.InteropServices.ComAliasName("CADViewLib.TxsgFloat")]
        public double X;

        [System.Runtime.InteropServices.ComAliasName("CADViewLib.TxsgFloat")]
        public double Y;

        [System.Runtime.InteropServices.ComAliasName("CADViewLib.TxsgFloat")]
        public double Z;
    }

    /// <summary>
    /// Explicit layout puts both fields at offset 0, so FRectLong and FRectPoint are two readings
    /// of the same 48 bytes.
    /// </summary>
    [System.Runtime.InteropServices.Guid("948268EC-B228-458F-9C3B-EDF9059C3123")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit, Pack=4)]
    public struct TxFRect
    {

        /// <summary>
        /// Left, Top and Z1 overlay FRectPoint.TopLeft.X, Y and Z, and Right, Bottom and Z2 overlay
        /// BottomRight.X, Y and Z.
        /// </summary>
        [System.Runtime.InteropServices.FieldOffset(0)]
        public tagFRectLong FRectLong;

        /// <summary>
        /// Setting FRectPoint.BottomRight.X to 5.0 makes FRectLong.Right read 5.0, because both
        /// occupy bytes 24 to 31.
        /// </summary>
        [System.Runtime.InteropServices.FieldOffset(0)]
        public tagFRectPoint FRectPoint;
    }

    [System.Runtime.InteropServices.Guid("3BE316C1-AF93-4A27-A2D8-6832B5CE32D2")]
    public enum TxMouseButton
    {

        mbLeft = 0,

        mbRight = 1,

        mbMiddle = 2,
    }

    [System.Runtime.InteropServices.Guid("82481125-DE4C-414C-A585-C458C9AD9C5C")]
    public enum TxPaperOrientation
    {

        poxPortrait = 0,

        poxLandscape = 1,
    }

    /// <summary>
    /// Two 4-byte ints, 8 bytes, in integer coordinates, unlike the double-based point structs.
    /// </summary>
    [System.Runtime.InteropServices.Guid("A1F6DC8F-63AE-43DF-B24D-E985DE274C4D")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct TxPoint
    {

        public int X;

        public int Y;
    }

    [System.Runtime.InteropServices.Guid("B7F16874-9BA5-4E52-A2F4-CFE044CABB99")]
    public enum TxPrintScale
    {

        poNone = 0,

        poProportional = 1,

        poPrintToFit = 2,
    }

    [System.Runtime.InteropServices.Guid("A1AE5523-3483-4FD0-A108-9812B62CFDA7")]
    public enum TxProgressStage
    {

        psStarting = 0,

        psRunning = 1,

        psEnding = 2,
    }

    /// <summary>
    /// Four ints in the order Left, Top, Right, Bottom, 16 bytes; tagRect relies on this order
    /// matching TxRectPoint.
    /// </summary>
    [System.Runtime.InteropServices.Guid("3E4384B0-C2AC-48BC-978F-478F791471E9")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct TxRectLong
    {

        public int Left;

        public int Top;

        public int Right;

        public int Bottom;
    }

    /// <summary>
    /// Two TxPoint values, 16 bytes, whose four ints line up with TxRectLong's fields in order.
    /// </summary>
    [System.Runtime.InteropServices.Guid("306C5012-6BC3-43CF-83C8-9F3B715A12CB")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct TxRectPoint
    {

        public TxPoint TopLeft;

        public TxPoint BottomRight;
    }

    /// <summary>
    /// Each value is a distinct bit (1 to 64), so states combine with bitwise OR; for example,
    /// ssShift | ssCtrl is 5. No member is 0, and without a Flags attribute, ToString on a
    /// combination prints the number rather than the names.
    /// </summary>
    [System.Runtime.InteropServices.Guid("F8F461E9-3E4C-4C43-B022-E16FEFE16B6E")]
    public enum TxShiftState
    {

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssShift = 1,

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssAlt = 2,

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssCtrl = 4,

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssLeft = 8,

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssRight = 16,

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssMiddle = 32,

        [System.Runtime.InteropServices.TypeLibVar(128)]
        ssDouble = 64,
    }

    /// <summary>
    /// Values run from 0 to 25 with no repeats except for the alias, and tbCopyEMF takes 15
    /// although it is declared last, so declaration order is not numeric order.
    /// </summary>
    [System.Runtime.InteropServices.Guid("CDADF81F-AD3D-4A31-92A0-99F688166B41")]
    public enum TxToolButton
    {

        tbOpen = 0,

        tbSave = 1,

        tbZoomIn = 2,

        tbZoomOut = 3,

        /// <summary>
        /// btFitToScreen shares the value 4, so Enum.ToString or GetName for 4 may return either
        /// name, and a switch cannot have case labels for both.
        /// </summary>
        tbFitToWindow = 4,

        /// <summary>
        /// The name projNetSlide uses for tbFitToWindow.
        /// </summary>
        btFitToScreen = tbFitToWindow,

        tbColored = 5,

        tbBlack = 6,

        tbBackWhite = 7,

        tbBackBlack = 8,

        tbRotClockwise = 9,

        tbRotateCounterclockwise = 10,

        tbOptions = 11,

        tbRegister = 12,

        tbPrintPreview = 13,

        tbPrint = 14,

        tbLayers = 16,

        tbOrbit3D = 17,

        tbBorder = 18,

        tbCopyBMP = 19,

        tbCheckUpdates = 20,

        tbAbout = 21,

        tbProperties = 22,

        tbFloatingLicProps = 23,

        tbToolBox = 24,

        tbLayoutToolBox = 25,

        /// <summary>
        /// 15 fills the slot between tbPrint (14) and tbLayers (16).
        /// </summary>
        tbCopyEMF = 15,
    }

    /// <summary>
    /// Two values, where 0 (btGlobal) is the default.
    /// </summary>
    [System.Runtime.InteropServices.Guid("835A29FA-6317-463D-BE55-A7AF887F4D26")]
    public enum TxsgBorderType
    {

        btGlobal = 0,

        btRatio = 1,
    }

    /// <summary>
    /// Same shape as TextClass, with events through IVertexEvents_Event; it shares DispIds 202 to
    /// 224 but has none of TextClass's 301 to 303 members.
    /// </summary>
    [System.Runtime.InteropServices.Guid("920CF301-65BE-4D87-A569-07124DFEE28F")]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.ComSourceInterfaces("CADViewLib.IVertexEvents\0\0")]
    public class VertexClass : IVertex, Vertex, IVertexEvents_Event
    {

        [System.Runtime.InteropServices.DispId(202)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern string EntName();

        [System.Runtime.InteropServices.DispId(203)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AddEntity([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity AEntity);

        [System.Runtime.InteropServices.DispId(204)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void CreateEntity();

        [System.Runtime.InteropServices.DispId(205)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void FreeEntity();

        [System.Runtime.InteropServices.DispId(206)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool GetBoxPoints([System.Runtime.InteropServices.In()] bool Full);

        [System.Runtime.InteropServices.DispId(207)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern double GetThickness();

        [System.Runtime.InteropServices.DispId(221)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetLType([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Value);

        [System.Runtime.InteropServices.DispId(222)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SetLWeight([System.Runtime.InteropServices.In()] int Value);

        [System.Runtime.InteropServices.DispId(224)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void AssignEntity([System.Runtime.InteropServices.In()][System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] Entity Source);
    }

    /// <summary>
    /// The point type that TextClass.GetBase reads and writes by ref; the fields are laid out X, Y,
    /// Z at offsets 0, 8 and 16.
    /// </summary>
    [System.Runtime.InteropServices.Guid("A802344E-D497-42C7-A338-80390CB62EC2")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct tagFPoint
    {

        [System.Runtime.InteropServices.ComAliasName("CADViewLib.TxsgFloat")]
        public double X;

        [System.Runtime.InteropServices.ComAliasName("CADViewLib.TxsgFloat")]
        public double Y;

        [System.Runtime.InteropServices.ComAliasName("CADViewLib.TxsgFloat")]
        public double Z;
    }

    /// <summary>
    /// Byte for byte the same union as TxFRect, over the same two member structs; only the type
    /// identity differs.
    /// </summary>
    [System.Runtime.InteropServices.Guid("2575BEB7-A1CA-4232-951C-B29561271809")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit, Pack=4)]
    public struct tagFRect
    {

        [System.Runtime.InteropServices.FieldOffset(0)]
        public tagFRectLong FRectLong;

        [System.Runtime.InteropServices.FieldOffset(0)]
        public tagFRectPoint FRectPoint;
    }

    /// <summary>
    /// Six doubles, 48 bytes, ordered so that Z1 sits after Top and Z2 after Bottom, which makes
    /// the first three fields match a tagFPoint and the last three another.
    /// </summary>
    [System.Runtime.InteropServices.Guid("5DCD15D6-CA77-4A39-B45C-A6EF72FF8925")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct tagFRectLong
    {

        public double Left;

        public double Top;

        public double Z1;

        public double Right;

        public double Bottom;

        public double Z2;
    }

    /// <summary>
    /// Two tagFPoint values, 48 bytes, matching tagFRectLong field for field when the two are
    /// overlaid.
    /// </summary>
    [System.Runtime.InteropServices.Guid("8A6F20E2-6B13-492A-9F0E-E4F4D5B52E9A")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack=4)]
    public struct tagFRectPoint
    {

        public tagFPoint TopLeft;

        public tagFPoint BottomRight;
    }

    /// <summary>
    /// A 16-byte integer union. RectLong.Left and Top overlay RectPoint.TopLeft.X and Y, and Right
    /// and Bottom overlay BottomRight.X and Y.
    /// </summary>
    [System.Runtime.InteropServices.Guid("89B5C5A4-0A3A-4137-B4B0-5435D83B4355")]
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit, Pack=4)]
    public struct tagRect
    {

        /// <summary>
        /// Writing RectLong.Right = 100 makes RectPoint.BottomRight.X read 100, since both sit at
        /// offset 8.
        /// </summary>
        [System.Runtime.InteropServices.FieldOffset(0)]
        public TxRectLong RectLong;

        /// <summary>
        /// Any code that changes TxRectLong or TxPoint changes how this view lines up with
        /// RectLong.
        /// </summary>
        [System.Runtime.InteropServices.FieldOffset(0)]
        public TxRectPoint RectPoint;
    }
}
