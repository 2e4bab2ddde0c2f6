/*
 * Declares the dispatch-only callback interface for a layout, with delegate types mirroring its
 * three methods. OnIterate takes DispId 201 here, which moves OnDraw to 202 and OnBoxPointProc to
 * 203. So a sink written against the insert or layer DispIds would route layout calls to the wrong
 * method.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface ILayoutEvents
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("36984FF9-E2B3-4BD0-BE30-AA00DFA22252")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface ILayoutEvents
    {

        /// <summary>
        /// The entity arrives as an IDispatch pointer marshaled to object, so the handler must cast
        /// it to a specific entity interface before calling typed members.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(201)]
        void OnIterate(
            [System.Runtime.InteropServices.InAttribute()]
            [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
            object Entity);

        /// <summary>
        /// Occurs when entity must be drawn
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(202)]
        void OnDraw();

        /// <summary>
        /// Occurs when entity is quered for grip points
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(203)]
        void OnBoxPointProc(
            [System.Runtime.InteropServices.InAttribute()]
            double X, 
            [System.Runtime.InteropServices.InAttribute()]
            double Y, 
            [System.Runtime.InteropServices.InAttribute()]
            double Z);
    }

    /// <summary>
    /// Hidden from COM; carries the point from OnBoxPointProc as X, Y and Z doubles.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void ILayoutEvents_OnBoxPointProcEventHandler(
        [System.Runtime.InteropServices.InAttribute()]
        double X, 
        [System.Runtime.InteropServices.InAttribute()]
        double Y, 
        [System.Runtime.InteropServices.InAttribute()]
        double Z);

    /// <summary>
    /// Mirrors OnDraw, with no parameters.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void ILayoutEvents_OnDrawEventHandler();

    /// <summary>
    /// Keeps the IDispatch marshaling of OnIterate, so the handler again receives a plain object to
    /// cast.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void ILayoutEvents_OnIterateEventHandler(
        [System.Runtime.InteropServices.InAttribute()]
        [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object Entity);
}
