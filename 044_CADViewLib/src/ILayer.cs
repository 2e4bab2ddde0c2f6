/*
 * Declares the COM dual interface for a layer entity, which adds no members of its own to IEntity.
 * Every member here is an inherited one redeclared with new, in the same order and with the same
 * DispIds as in the other entity interfaces. A ComImport interface builds its vtable only from its
 * own declarations, so the order below decides which slot each call lands in.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface ILayer
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("764B4B7D-8D29-4063-8E8A-1DD85A79D59E")]
    public interface ILayer : CADViewLib.IEntity
    {

        /// <summary>
        /// EntName returns a BSTR, which interop converts into a managed string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        new string EntName();

        [System.Runtime.InteropServices.DispIdAttribute(203)]
        new void AddEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity AEntity);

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
        /// AssignEntity is last, so its slot follows the eight members before it. Any order that
        /// differs from the COM interface would misroute vtable calls.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        new void AssignEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity Source);
    }
}
