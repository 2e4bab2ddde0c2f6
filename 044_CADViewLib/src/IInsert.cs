/*
 * Declares the COM dual interface through which .NET code calls an insert entity. It inherits the
 * common entity members and adds calls for attributes, block lookup by name, the transformation
 * matrix, and the color and layer that apply once ByBlock values are resolved. ComImport and Guid
 * bind it to an existing COM interface. TypeLibType 4160 combines the dual and dispatchable flags,
 * so calls can go through the vtable or through IDispatch by DispId. The inherited members are
 * redeclared because a ComImport interface lays out its vtable from its own declarations in order,
 * so reordering or dropping any of them shifts every later slot.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface IInsert
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("8AF5C4A2-5C87-45AC-9D11-966BE95136AB")]
    public interface IInsert : CADViewLib.IEntity
    {

        /// <summary>
        /// Redeclared with new so that the inherited member keeps its DispId and its place in this
        /// interface's vtable. The same reason holds for each new member that follows.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        new string EntName();

        /// <summary>
        /// The entity is marshaled as an in-only COM interface pointer, so the callee gets a
        /// reference to the caller's object rather than a value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        new void AddEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity AEntity);

        /// <summary>
        /// CreateEntity and FreeEntity take no arguments and return nothing. Because neither uses
        /// PreserveSig, a failing HRESULT reaches managed code as a COMException.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(204)]
        new void CreateEntity();

        [System.Runtime.InteropServices.DispIdAttribute(205)]
        new void FreeEntity();

        /// <summary>
        /// Full is passed in only, and the outcome comes back as the bool return value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(206)]
        new bool GetBoxPoints(
            [System.Runtime.InteropServices.InAttribute()]
            bool Full);

        [System.Runtime.InteropServices.DispIdAttribute(207)]
        new double GetThickness();

        /// <summary>
        /// The line type is passed as a general Entity, so this signature itself does not narrow
        /// what may be passed.
        /// </summary>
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
        /// DispIds 202 to 224 are the same as in the layer, layout and polyline interfaces, so a
        /// late-bound caller reaches the same member whichever of them it holds.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        new void AssignEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity Source);

        /// <summary>
        /// Insert specific. Try to find the attribute in the supplied location.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(401)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        CADViewLib.Attrib Attrib(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            string S, 
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.OutAttribute()]
            ref CADViewLib.tagFPoint P);

        /// <summary>
        /// Insert specific. Finds a block by name
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(402)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        CADViewLib.Block FindBlock(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Converter AConverter, 
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            string AName);

        /// <summary>
        /// GetMatrix passes the matrix as a VARIANT in both directions. The caller hands in a ref
        /// object and reads back whatever is written, casting it itself because the signature does
        /// not fix its type. SetMatrix takes the same VARIANT form in one direction only.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(403)]
        void GetMatrix(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.OutAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
            ref object Matrix);

        /// <summary>
        /// Returns color of block including those that have been set to ByBlock
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(404)]
        [return: System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_COLOR")]
        uint RealColor(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.ComAliasNameAttribute("stdole.OLE_COLOR")]
            uint AColor);

        /// <summary>
        /// Returns Layer of block including those that have been set to ByBlock
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(405)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
        CADViewLib.Layer RealLayer();

        /// <summary>
        /// Insert specific. Sets the insert matrix
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(406)]
        void SetMatrix(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
            object Matrix);
    }
}
