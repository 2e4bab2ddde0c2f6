/*
 * Declares the COM dual interface for a polyline, derived from IGroup. It redeclares the inherited
 * entity members and Iterate with new so they keep their DispIds and vtable order. It then adds
 * area, hatch arrow and dotted point data, vertex coordinates and polyface vertex indexes. Indexed
 * COM properties appear as get_ and set_ methods taking an int index. Only Arrows has a setter, so
 * dotted points, coordinates and polyface indexes are read-only through this interface. Every
 * indexed value comes back by value as a struct, so changing the returned copy does not change the
 * polyline.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface IPolyline
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    [System.Runtime.InteropServices.GuidAttribute("9B125218-B3D2-4EEE-8335-1EAA591631D7")]
    public interface IPolyline : CADViewLib.IGroup
    {

        /// <summary>
        /// Redeclared with new to hold DispId 202 and the first vtable slot, as in the other entity
        /// interfaces.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
        new string EntName();

        /// <summary>
        /// The entity is passed in as a COM interface pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        new void AddEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity AEntity);

        [System.Runtime.InteropServices.DispIdAttribute(204)]
        new void CreateEntity();

        [System.Runtime.InteropServices.DispIdAttribute(205)]
        new void FreeEntity();

        /// <summary>
        /// Full goes in by value, and the result is returned as a bool.
        /// </summary>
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
        /// AssignEntity keeps DispId 224 like the other entity interfaces. Iterate under DispId 301
        /// follows it, as it does in the layout interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(224)]
        new void AssignEntity(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Entity Source);

        /// <summary>
        /// Iterates the members of the Polyline. Iterator is created from Converter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(301)]
        new void Iterate(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            CADViewLib.Converter AConverter);

        /// <summary>
        /// Returns the area of the Polyline.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(401)]
        double GetArea();

        /// <summary>
        /// Returns or sets a Arrow Direction and lengths PointF for hatch with Arrows style
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(408)]
        CADViewLib.tagFPoint get_Arrows(
            [System.Runtime.InteropServices.InAttribute()]
            int Index);

        /// <summary>
        /// set_Arrows shares DispId 408 with get_Arrows because both are accessors of one indexed
        /// COM property. IDispatch callers therefore see a single property, with the index first
        /// and the new tagFPoint second.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(408)]
        void set_Arrows(
            [System.Runtime.InteropServices.InAttribute()]
            int Index, 
            [System.Runtime.InteropServices.InAttribute()]
            CADViewLib.tagFPoint Value);

        /// <summary>
        /// Returns a Dotted Point for DottedPoint style of Hatch
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(410)]
        CADViewLib.tagFPoint get_DottedPoints(
            [System.Runtime.InteropServices.InAttribute()]
            int Index);

        /// <summary>
        /// Returns a Coordinates of Polyline
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(418)]
        CADViewLib.tagFPoint get_Points(
            [System.Runtime.InteropServices.InAttribute()]
            int Index);

        /// <summary>
        /// Gets a number of edge and Vertex Index for a Poliline of Mesh
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(420)]
        CADViewLib.TPolyFaceVertexIndexes get_PolyFaceVertexIndexes(
            [System.Runtime.InteropServices.InAttribute()]
            int Index);
    }
}
