/*
 * Declares a wrapper that lets managed code call a COM dimension object. No member has a managed
 * body. Each extern method marked InternalCall with MethodCodeType.Runtime is forwarded by the CLR
 * to the matching member of the COM object created from the class Guid. Constructing the class
 * asks COM for that object, so it throws a COMException if the class is not registered. DispIds
 * 202 to 224 repeat the numbers used by the other entity wrappers, and 401 to 406 belong to this
 * class alone.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CADViewLib
{
    /// <summary>
    /// ClassInterfaceType.None stops the runtime from generating a class interface, so the type's
    /// COM surface is only the interfaces it lists. TypeLibType(2) is the FCanCreate flag. The
    /// event source string is a null-separated list ending in a double null, and here it names
    /// IInsertEvents.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("CADViewLib.IInsertEvents\0\0")]
    [Guid("B343FF25-D69D-49F9-89BD-F9BBCE731D06")]
    [TypeLibType(2)]
    [ComImport]
    public class DimensionClass : IDimension, Dimension, IInsertEvents_Event
    {
        [DispId(202)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string EntName();
        [DispId(203)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AddEntity([In][MarshalAs(UnmanagedType.Interface)] Entity AEntity);
        [DispId(204)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CreateEntity();
        [DispId(205)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void FreeEntity();
        [DispId(206)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool GetBoxPoints([In] bool Full);
        [DispId(207)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern double GetThickness();
        [DispId(221)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetLType([In][MarshalAs(UnmanagedType.Interface)] Entity Value);
        [DispId(222)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetLWeight([In] int Value);
        [DispId(224)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AssignEntity([In][MarshalAs(UnmanagedType.Interface)] Entity Source);
        [DispId(401)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Attrib Attrib([In][MarshalAs(UnmanagedType.BStr)] string S, [In, Out] ref tagFPoint P);
        [DispId(402)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Block FindBlock([In][MarshalAs(UnmanagedType.Interface)] Converter AConverter, [In][MarshalAs(UnmanagedType.BStr)] string AName);
        [DispId(403)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void GetMatrix([In, Out][MarshalAs(UnmanagedType.Struct)] ref object Matrix);
        [DispId(404)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: ComAliasName("stdole.OLE_COLOR")]
        public virtual extern uint RealColor([In][ComAliasName("stdole.OLE_COLOR")] uint AColor);
        [DispId(405)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Layer RealLayer();
        [DispId(406)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetMatrix([In][MarshalAs(UnmanagedType.Struct)] object Matrix);
    }
}
