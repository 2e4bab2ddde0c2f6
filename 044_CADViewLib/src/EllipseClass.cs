/*
 * Wraps a COM ellipse object so that managed code can call it. Every member is an extern stub that
 * the CLR forwards to the COM object created from the class Guid, turning strings into BSTRs and
 * entity arguments into interface pointers. The class shares the entity members at DispIds 202 to
 * 224 with the other wrappers and adds Iterate at 301 and GetArea at 401. It exposes indexed point
 * data through accessor pairs marked SpecialName, and its events come through IEllipseEvents.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CADViewLib
{
    [Guid("21F03110-6119-4B22-AC55-C91A55C22E5E")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("CADViewLib.IEllipseEvents\0\0")]
    [ComImport]
    [TypeLibType(2)]
    public class EllipseClass : IEllipse, Ellipse, IEllipseEvents_Event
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
        /// <summary>
        /// The converter goes across as an interface pointer, so the COM object works on the
        /// caller's converter rather than on a copy.
        /// </summary>
        [DispId(301)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void Iterate([In][MarshalAs(UnmanagedType.Interface)] Converter AConverter);
        [DispId(401)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern double GetArea();
        /// <summary>
        /// get_Arrows and set_Arrows share DispId 408 because they are the getter and setter of one
        /// indexed property. Index selects the element, and the tagFPoint is passed by value in
        /// both directions.
        /// </summary>
        [DispId(408)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern tagFPoint get_Arrows([In] int Index);
        [DispId(408)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern void set_Arrows([In] int Index, [In] tagFPoint Value);
        /// <summary>
        /// DottedPoints, Points and PolyFaceVertexIndexes declare only a getter here, so through
        /// this class these indexed values can be read but not assigned.
        /// </summary>
        [DispId(410)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern tagFPoint get_DottedPoints([In] int Index);
        [DispId(418)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern tagFPoint get_Points([In] int Index);
        /// <summary>
        /// The returned TPolyFaceVertexIndexes is a value type copied out of the call, so editing
        /// the local copy does not change the ellipse.
        /// </summary>
        [DispId(420)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        public virtual extern TPolyFaceVertexIndexes get_PolyFaceVertexIndexes([In] int Index);
    }
}
