/*
 * Declares the dispatch-only callback interface an insert uses to ask for drawing and to report
 * grip points. It also declares managed delegate types that mirror its two methods.
 * InterfaceIsIDispatch means calls arrive by DispId alone, so the DispIds, not the declaration
 * order, decide which method runs.
 */
namespace CADViewLib
{
    #pragma warning disable 1591
    #pragma warning disable 1573


    /// <summary>
    /// Interface IInsertEvents
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [System.Runtime.InteropServices.GuidAttribute("72087A6D-DE92-4F76-BF1A-91C4E782933D")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4096)))]
    public interface IInsertEvents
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
    /// Hidden from COM; its three doubles match the X, Y and Z that OnBoxPointProc receives as one
    /// point.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void IInsertEvents_OnBoxPointProcEventHandler(
        [System.Runtime.InteropServices.InAttribute()]
        double X, 
        [System.Runtime.InteropServices.InAttribute()]
        double Y, 
        [System.Runtime.InteropServices.InAttribute()]
        double Z);

    /// <summary>
    /// Mirrors OnDraw, taking no arguments and returning nothing.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void IInsertEvents_OnDrawEventHandler();
}
