namespace AxprojProfilPicDxf
{
	using System.Runtime.InteropServices;  		

	/// <summary>
    /// <para>
    /// Event Multicaster for AxctrlProfilPicDxf control
    /// </para>
    /// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class AxctrlProfilPicDxfEventMulticaster : projProfilPicDxf.__ctrlProfilPicDxf
	{
	    /// <summary>
	    /// <para>
        /// Parent control
        /// </para>
        /// </summary>
		private AxctrlProfilPicDxf parent;

		/// <summary>
	    /// <para>
        /// Constructor
        /// </para>
        /// </summary>
        /// <param name="parent">
        /// Parent control
        /// </param>
		public AxctrlProfilPicDxfEventMulticaster(AxctrlProfilPicDxf parent)
		{
			// Not checked for null here; a null parent fails only when an event arrives.
			this.parent = parent;
		}

		/// <summary>
        /// <para>
        /// Handle ChangedProfildata event
        /// </para>
        /// </summary>
        /// <param name="profilname">
        /// The profilname string value
        /// </param>
        /// <param name="bNr">
        /// The bNr integer value
        /// </param>
		public virtual void ChangedProfildata(string profilname, int bNr)
		{
			// The two values the control sends are bundled into one argument object, as .NET event
			// handlers take only a sender and one argument.
			__ctrlProfilPicDxf_ChangedProfildataEvent eventArg = new __ctrlProfilPicDxf_ChangedProfildataEvent(profilname, bNr);
			// The wrapper control, not this multicaster, is passed as sender, so form handlers see
			// the control they attached to.
			parent.RaiseOnChangedProfildata(parent, eventArg);
		}

		/// <summary>
        /// <para>
        /// Handle ErrorProfilDisplay event
        /// </para>
        /// </summary>
        /// <param name="errString">
        /// The errString string value
        /// </param>
        /// <param name="errNum">
        /// The errNum integer value
        /// </param>
		public virtual void ErrorProfilDisplay(string errString, int errNum)
		{
			__ctrlProfilPicDxf_ErrorProfilDisplayEvent eventArg = new __ctrlProfilPicDxf_ErrorProfilDisplayEvent(errString, errNum);
			// Same pattern as above.
			parent.RaiseOnErrorProfilDisplay(parent, eventArg);
		}
	}
}
