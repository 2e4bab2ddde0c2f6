/*
 * Binds a COM control into managed code. The class and its dual interface expose the control's
 * methods and its Mirror property, and the runtime forwards each call to the COM object by DispId
 * or vtable slot. Events travel the other way: the control calls the IDispatch source interface,
 * and the sink helper implements it and hands each call to the delegate stored in its fields. The
 * two delegate types fix the event signatures, with strings marshalled as BSTR.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace projProfilPicDxf
{
    /// <summary>
    /// Receives the control's event calls through the source interface and relays them. It is
    /// hidden from type library browsers and has no class interface, so COM sees only the event
    /// interface it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __ctrlProfilPicDxf_SinkHelper : __ctrlProfilPicDxf
    {
        /// <summary>
        /// Target for ChangedProfildata; null means that event is dropped. Because it is a
        /// delegate, several handlers can be combined into it and all are called in turn.
        /// </summary>
        public __ctrlProfilPicDxf_ChangedProfildataEventHandler m_ChangedProfildataDelegate;

        /// <summary>
        /// Target for ErrorProfilDisplay, with the same null and multicast rules as the field
        /// above.
        /// </summary>
        public __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler m_ErrorProfilDisplayDelegate;

        /// <summary>
        /// Connection cookie. The constructor sets it to 0 and nothing in this class changes it
        /// afterwards.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Reached when the control fires DispId 1. It passes the profile name and number on
        /// unchanged, or does nothing when no handler is stored.
        /// </summary>
        public void ChangedProfildata(string Profilname, int bNr)
        {
            if (m_ChangedProfildataDelegate != null)
            {
                m_ChangedProfildataDelegate(Profilname, bNr);
            }
        }

        /// <summary>
        /// Reached for DispId 2. It forwards the error text and number the same way, and silently
        /// ignores them when no handler is set.
        /// </summary>
        public void ErrorProfilDisplay(string errString, int errNum)
        {
            if (m_ErrorProfilDisplayDelegate != null)
            {
                m_ErrorProfilDisplayDelegate(errString, errNum);
            }
        }

        /// <summary>
        /// Internal, so only this assembly can create a sink. It starts with no handlers and a zero
        /// cookie, so events that arrive before handlers are assigned are ignored.
        /// </summary>
        internal __ctrlProfilPicDxf_SinkHelper()
        {
            m_dwCookie = 0;
            m_ChangedProfildataDelegate = null;
            m_ErrorProfilDisplayDelegate = null;
        }
    }
}
#pragma warning restore 1591
namespace projProfilPicDxf
{
    /// <summary>
    /// Handler shape for error reports. ComVisible(false) keeps this delegate out of anything
    /// exported to COM, and the text arrives marshalled from a BSTR.
    /// </summary>
    [ComVisible(false)]
    public delegate void __ctrlProfilPicDxf_ErrorProfilDisplayEventHandler([In][MarshalAs(UnmanagedType.BStr)] string errString, [In] int errNum);
}
#pragma warning restore 1591
namespace projProfilPicDxf
{
    /// <summary>
    /// Handler shape for the change notification, which carries a BSTR profile name and an integer.
    /// </summary>
    [ComVisible(false)]
    public delegate void __ctrlProfilPicDxf_ChangedProfildataEventHandler([In][MarshalAs(UnmanagedType.BStr)] string Profilname, [In] int bNr);
}
#pragma warning restore 1591
namespace projProfilPicDxf
{
    /// <summary>
    /// Event source interface that the control calls into. It is IDispatch-only, so calls are
    /// matched by DispIds 1 and 2 rather than by member order, and those ids must match the
    /// control's own.
    /// </summary>
    [ComImport]
    [Guid("586E445C-612C-4050-816E-492D96F7E052")]
    [TypeLibType(4240)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __ctrlProfilPicDxf
    {
        /// <summary>
        /// PreserveSig keeps the signature exactly as declared, with no HRESULT-to-exception
        /// rewriting.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1)]
        void ChangedProfildata([In][MarshalAs(UnmanagedType.BStr)] string Profilname, [In] int bNr);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(2)]
        void ErrorProfilDisplay([In][MarshalAs(UnmanagedType.BStr)] string errString, [In] int errNum);
    }
}
#pragma warning restore 1591
namespace projProfilPicDxf
{
    [ComImport]
    [TypeLibType(32)]
    [Guid("0DEADF22-493B-4D34-82AE-AD74BDF1004A")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("projProfilPicDxf.__ctrlProfilPicDxf\0\0")]
    public partial class ctrlProfilPicDxfClass : _ctrlProfilPicDxf, ctrlProfilPicDxf, __ctrlProfilPicDxf_Event
    {
        /// <summary>
        /// The getter and setter share one DispId, as COM property get and put do. The runtime
        /// tells them apart by invoke kind.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027203)]
        public virtual extern bool get_Mirror();

        /// <summary>
        /// Takes the new value by reference instead of by value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027203)]
        public virtual extern void set_Mirror([In][Out] ref bool p0);

        /// <summary>
        /// Every parameter except the name has an ordinary default. The result is a VARIANT
        /// unpacked into object, so callers must check its runtime type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809502)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LoadProfilBearbeitungsPicture([In][MarshalAs(UnmanagedType.BStr)] string Profilname, [In] int bNr = 0, [In][MarshalAs(UnmanagedType.BStr)] string paramName = "", [In] double paramVal = 0.0, [In] int toolColor = 16711680, [In] bool withGrid = true);

        /// <summary>
        /// paramName is in/out, so the control may overwrite the caller's string. The short result
        /// is whatever the control returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809503)]
        public virtual extern short ShowProfilWerkzeugParameter([In][Out][MarshalAs(UnmanagedType.BStr)] ref string paramName);

        /// <summary>
        /// withGrid is optional and defaults to true. Both arguments are passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809504)]
        public virtual extern short LoadDXFProfilPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Profilname, [In][Out][Optional][DefaultParameterValue(true)] ref bool withGrid);

        /// <summary>
        /// The tool name and three position values are required. Rotation, colour and text are
        /// optional and default to 0.0, 0 and an empty string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809505)]
        public virtual extern short AddDXFToolPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string tool, [In][Out] ref double yPrePos, [In][Out] ref double zPrePos, [In][Out] ref double depth, [In][Out][Optional][DefaultParameterValue(0.0)] ref double rot, [In][Out][Optional][DefaultParameterValue(0)] ref int colour, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string toolText);

        /// <summary>
        /// Returns a VARIANT as object, and the tool name is passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809506)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object RemoveToolFromPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string tool);

        /// <summary>
        /// Only marking is required. Unlike the other optional parameters, moveToolPic declares no
        /// default value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809507)]
        public virtual extern short AddMarkingToPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string marking, [In][Out][Optional][DefaultParameterValue(0.0)] ref double yPos, [In][Out][Optional][DefaultParameterValue(0.0)] ref double zPos, [In][Out][Optional][DefaultParameterValue(0.0)] ref double depth, [In][Out][Optional][DefaultParameterValue(0.0)] ref double rot, [In][Out][Optional][DefaultParameterValue((short)0)] ref short kind, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string moveToolPic, [In][Out][Optional][DefaultParameterValue(0)] ref int colour, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string markingText);

        /// <summary>
        /// Counterpart of AddMarkingToPicture that works by marking name and returns a VARIANT as
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809508)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object RemoveMarkingFromPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string marking);

        /// <summary>
        /// Takes no arguments and returns nothing, so the grid state after the toggle is not
        /// reported through this call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809509)]
        public virtual extern void ToggleGrid();

        /// <summary>
        /// No arguments; it goes to DispId 1610809510.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809510)]
        public virtual extern void Refresh();

        /// <summary>
        /// No arguments; it goes to DispId 1610809511.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809511)]
        public virtual extern void Clear();

        /// <summary>
        /// Passes button, shift state and coordinates to the control, each by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809531)]
        public virtual extern void MouseDown_Call([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);
    }
}
#pragma warning restore 1591
#pragma warning restore 1591
namespace projProfilPicDxf
{
    /// <summary>
    /// No InterfaceType attribute is given, so this is a dual interface. Early-bound calls use
    /// vtable slots in declaration order, so members must not be reordered, added or removed unless
    /// the control matches.
    /// </summary>
    [ComImport]
    [Guid("8ACACBAD-F303-4777-9CA1-9B5B59B2AC73")]
    [TypeLibType(4304)]
    [ComConversionLoss]
    public interface _ctrlProfilPicDxf
    {
        /// <summary>
        /// Every member here must keep the same signature and DispId as the matching class method,
        /// because the class implements this interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027203)]
        bool get_Mirror();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(1745027203)]
        void set_Mirror([In][Out] ref bool p0);

        /// <summary>
        /// Declares the same defaults as the class method. A caller sees whichever set belongs to
        /// the static type it calls through.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809502)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LoadProfilBearbeitungsPicture([In][MarshalAs(UnmanagedType.BStr)] string Profilname, [In] int bNr = 0, [In][MarshalAs(UnmanagedType.BStr)] string paramName = "", [In] double paramVal = 0.0, [In] int toolColor = 16711680, [In] bool withGrid = true);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809503)]
        short ShowProfilWerkzeugParameter([In][Out][MarshalAs(UnmanagedType.BStr)] ref string paramName);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809504)]
        short LoadDXFProfilPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Profilname, [In][Out][Optional][DefaultParameterValue(true)] ref bool withGrid);

        /// <summary>
        /// Position, depth and rotation are doubles passed by reference, so the control can write
        /// back into them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809505)]
        short AddDXFToolPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string tool, [In][Out] ref double yPrePos, [In][Out] ref double zPrePos, [In][Out] ref double depth, [In][Out][Optional][DefaultParameterValue(0.0)] ref double rot, [In][Out][Optional][DefaultParameterValue(0)] ref int colour, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string toolText);

        [DispId(1610809506)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object RemoveToolFromPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string tool);

        /// <summary>
        /// Holds the same nine parameters in the same order as the class method, because the slot
        /// layout depends on it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809507)]
        short AddMarkingToPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string marking, [In][Out][Optional][DefaultParameterValue(0.0)] ref double yPos, [In][Out][Optional][DefaultParameterValue(0.0)] ref double zPos, [In][Out][Optional][DefaultParameterValue(0.0)] ref double depth, [In][Out][Optional][DefaultParameterValue(0.0)] ref double rot, [In][Out][Optional][DefaultParameterValue((short)0)] ref short kind, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string moveToolPic, [In][Out][Optional][DefaultParameterValue(0)] ref int colour, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string markingText);

        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(1610809508)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object RemoveMarkingFromPicture([In][Out][MarshalAs(UnmanagedType.BStr)] ref string marking);

        /// <summary>
        /// The attribute order differs from nearby members, but it has no effect on dispatch.
        /// </summary>
        [DispId(1610809509)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ToggleGrid();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809510)]
        void Refresh();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809511)]
        void Clear();

        /// <summary>
        /// This is the last vtable slot, so a new member must go after it to keep the earlier slots
        /// in place.
        /// </summary>
        [DispId(1610809531)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void MouseDown_Call([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);
    }
}
#pragma warning restore 1591
