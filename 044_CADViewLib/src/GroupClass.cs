/*
 * Wraps a COM group object. It carries the same entity members at DispIds 202 to 224 as the other
 * wrappers, plus Iterate at 301. Each member is forwarded by the CLR to the COM object created
 * from the Guid, and events come through IGroupEvents.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CADViewLib
{
    [ComSourceInterfaces("CADViewLib.IGroupEvents\0\0")]
    [Guid("AFDD88B7-8800-48CB-A099-F03C11F8AF14")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(18)]
    public class GroupClass : IGroup, Group, IGroupEvents_Event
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
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(221)]
        public virtual extern void SetLType([In][MarshalAs(UnmanagedType.Interface)] Entity Value);
        [DispId(222)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void SetLWeight([In] int Value);
        [DispId(224)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AssignEntity([In][MarshalAs(UnmanagedType.Interface)] Entity Source);
        /// <summary>
        /// Iterate has the same DispId and signature here as in the ellipse wrapper, so a
        /// late-bound caller can invoke it on either object through DispId 301.
        /// </summary>
        [DispId(301)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Iterate([In][MarshalAs(UnmanagedType.Interface)] Converter AConverter);
    }
}
