/*
 * Declares the COM dual interface for a layout entity. It redeclares the nine inherited IEntity
 * members with new, in vtable order, and adds Iterate under DispId 301 without new, since that
 * member belongs to this interface itself. Iterate takes a converter and walks the layout's
 * members. Those members are reported through the OnIterate callback of the layout events
 * interface, not returned from the call.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface ILayout
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("C867C2DD-17A0-40DE-A853-CD06649238AF")]
    public interface ILayout : CADViewLib.IEntity
    {

        /// <summary>
        /// Redeclared with new so that the inherited member keeps DispId 202 and its vtable
        /// position in this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        new string EntName();

        [System.Runtime.InteropServices.DispIdAttribute(203)]
        new void AddEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity AEntity);

        /// <summary>
        /// CreateEntity and FreeEntity take no arguments and return nothing. Because neither uses
        /// PreserveSig, a failure reaches managed code as a COMException.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        new void CreateEntity();

        [System.Runtime.InteropServices.DispIdAttribute(205)]
        new void FreeEntity();

        [System.Runtime.InteropServices.DispIdAttribute(206)]
        new bool GetBoxPoints(
            [System.Runtime.InteropServices.InAttribute()]
            bool Full);

        [System.Runtime.InteropServices.DispIdAttribute(207)]
        new double GetThickness();

        [System.Runtime.InteropServices.DispIdAttribute(221)]
        new void SetLType(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity Value);

        [System.Runtime.InteropServices.DispIdAttribute(222)]
        new void SetLWeight(
            [System.Runtime.InteropServices.InAttribute()]
            int Value);

        /// <summary>
        /// The source entity goes in as an interface pointer only. Iterate follows it, so its slot
        /// comes right after the inherited members.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        new void AssignEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity Source);

        /// <summary>
        /// Iterates the members of the Layout. Iterator is created from Converter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(301)]
        void Iterate(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Converter AConverter);
    }
}
