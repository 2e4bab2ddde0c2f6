/*
 * Declares a COM wrapper that holds only the entity members at DispIds 202 to 224, which the
 * dimension, ellipse and group wrappers repeat with the same numbers. Each method is an extern
 * stub that the CLR dispatches to the COM object created from the Guid. A failing HRESULT from
 * that object surfaces in managed code as an exception.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CADViewLib
{
    [Guid("904A492A-28B8-4F10-91A9-074FDCB0E2D3")]
    [ComSourceInterfaces("CADViewLib.IEntityEvents\0\0")]
    [TypeLibType(2)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport]
    public class EntityClass : IEntity, Entity, IEntityEvents_Event
    {
        /// <summary>
        /// The result arrives as a BSTR, which the interop layer converts to a managed string and
        /// then frees.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(202)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string EntName();
        /// <summary>
        /// AEntity, like Value in SetLType and Source in AssignEntity, is marshalled as an
        /// interface pointer, so the callee receives a reference to the caller's object and not a
        /// copy.
        /// </summary>
        [DispId(203)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void AddEntity([In][MarshalAs(UnmanagedType.Interface)] Entity AEntity);
        [DispId(204)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void CreateEntity();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(205)]
        public virtual extern void FreeEntity();
        [DispId(206)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern bool GetBoxPoints([In] bool Full);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(207)]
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
    }
}
