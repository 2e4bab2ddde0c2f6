/*
 * Declares the dispatch-only callback interface for a layer, with the same two methods and DispIds
 * as the insert callbacks. It also declares delegate types matching each method. Because dispatch
 * calls are routed by DispId, these numbers must match the ones the COM side raises.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface ILayerEvents
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("94C2B9CE-7674-4151-B0F5-F39CB0379EB5")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface ILayerEvents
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
    }

    /// <summary>
    /// Not COM-visible. Its parameters repeat OnBoxPointProc, so a handler receives one point as
    /// three separate doubles.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void ILayerEvents_OnBoxPointProcEventHandler(
        [System.Runtime.InteropServices.InAttribute()]
        double X, 
        [System.Runtime.InteropServices.InAttribute()]
        double Y, 
        [System.Runtime.InteropServices.InAttribute()]
        double Z);

    /// <summary>
    /// Same shape as OnDraw: no arguments, no result.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void ILayerEvents_OnDrawEventHandler();
}
