namespace AxSLIDELib {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Event multicaster class for Slide control events. This class exposes
    /// the single-cast source interface supported by the Slide control as
    /// an event source that supports multiple subscribers. It also provides
    /// methods for raising those events. 
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxSlideEventMulticaster : SLIDELib._DSlideEvents {
        
        /// <summary>
        /// Set only by the constructor and never checked for null. Every handler below dereferences
        /// it, so a null parent makes the first forwarded notification throw
        /// NullReferenceException.
        /// </summary>
        private AxSlide parent;
        
        /// <summary>
        /// Default constructor.
        /// </summary>
        /// <param name="parent">
        /// The control that this object is performing services for.
        /// </param>
        public AxSlideEventMulticaster(AxSlide parent) {
            // remember the control so that we can call its events
            this.parent = parent;
        }
        
        /// <summary>
        /// Event handler that is called when the LButtonDown event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void LButtonDown() {
            // The native notification carries no data, so each call builds a fresh, empty
            // EventArgs and nothing is shared between notifications.
            System.EventArgs e = new System.EventArgs();
            // The wrapper itself is passed as the sender, so subscribers see the hosting control
            // rather than this multicaster as the event source.
            parent.RaiseOnLButtonDown(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the LButtonDblClk event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void LButtonDblClk() {
            System.EventArgs e = new System.EventArgs();
            // A double-click follows the same relay as a press: the wrapper is the sender and the
            // arguments are empty.
            parent.RaiseOnLButtonDblClk(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the LButtonUp event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void LButtonUp() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnLButtonUp(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the RButtonDown event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void RButtonDown() {
            System.EventArgs e = new System.EventArgs();
            // The right and middle button handlers keep the same rule. Each forwards only to its
            // matching raise method on the wrapper, with the wrapper as sender.
            parent.RaiseOnRButtonDown(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the RButtonDblClk event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void RButtonDblClk() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnRButtonDblClk(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the RButtonUp event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void RButtonUp() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnRButtonUp(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the MButtonDown event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void MButtonDown() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnMButtonDown(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the MButtonDblClk event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void MButtonDblClk() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnMButtonDblClk(parent, e);
        }
        
        /// <summary>
        /// Event handler that is called when the MButtonUp event is fired.
        /// This method calls all the event subscribers.
        /// </summary>
        public virtual void MButtonUp() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnMButtonUp(parent, e);
        }
    }
}
