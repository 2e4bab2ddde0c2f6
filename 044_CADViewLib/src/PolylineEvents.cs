/*
 * Declares the dispatch-only callback interface for a polyline, with delegate types mirroring its
 * three methods. OnDraw and OnBoxPointProc keep DispIds 201 and 202 as for inserts and layers.
 * OnIterate takes 203, the reverse of the layout interface, where it is 201. These numbers must
 * match what the COM side raises, because dispatch calls are routed by DispId alone.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface IPolylineEvents
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("E0E5CCA4-6ED8-4568-BAEC-E920B2281076")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface IPolylineEvents
    {

        /// <summary>
        /// Occurs when entity must be drawn
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(201)]
        void OnDraw();

        /// <summary>
        /// Occurs when entity is quered for grip points
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        void OnBoxPointProc(
            [System.Runtime.InteropServices.InAttribute()]
            double X, 
            [System.Runtime.InteropServices.InAttribute()]
            double Y, 
            [System.Runtime.InteropServices.InAttribute()]
            double Z);

        /// <summary>
        /// AEntity comes in as an IDispatch pointer marshaled to object, so the receiver casts it
        /// to a concrete entity interface before using it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        void OnIterate(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            object AEntity);
    }

    /// <summary>
    /// Not COM-visible; its X, Y and Z doubles match the point passed to OnBoxPointProc.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void IPolylineEvents_OnBoxPointProcEventHandler(
        [System.Runtime.InteropServices.InAttribute()]
        double X, 
        [System.Runtime.InteropServices.InAttribute()]
        double Y, 
        [System.Runtime.InteropServices.InAttribute()]
        double Z);

    /// <summary>
    /// Mirrors OnDraw, which takes nothing and returns nothing.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void IPolylineEvents_OnDrawEventHandler();

    /// <summary>
    /// Repeats the IDispatch marshaling of OnIterate, so the delegate also receives the entity as
    /// an untyped object.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void IPolylineEvents_OnIterateEventHandler(
        [System.Runtime.InteropServices.InAttribute()]
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object AEntity);
}
