using System;

namespace HMI.Core.Events
{
    /// <summary>
    /// Represents the arguments used in error events.
    /// </summary>
    public class ErrorEventArgs : EventArgs
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ErrorEventArgs"/> class.
        /// </summary>
        /// <param name="msg">The Error message.</param>
        /// <param name="ex">The Exception</param>
        public ErrorEventArgs(string msg, Exception ex)
        {
            // Neither argument is checked, so a null message or null exception is stored as given;
            // listeners must handle null in both properties.
            this.ErrorMsg = msg;
            this.Exception = ex;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ErrorEventArgs"/> class.
        /// </summary>
        /// <param name="msg">The Error message</param>
        public ErrorEventArgs(string msg) : this(msg, null)
        {
            
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ErrorEventArgs"/> class.
        /// </summary>
        /// <param name="ex">The Exception</param>
        public ErrorEventArgs(Exception ex) : this("", ex)
        {

        }

        #endregion Constructors

        #region Properties

        /// <summary>
        /// Gets the error message.
        /// </summary>
        public string ErrorMsg
        {
            // Private setter: the message is fixed at construction, so every listener sees the
            // same value. Built from an exception alone it is an empty string, not null.
            get; private set;
        }

        /// <summary>
        /// Gets the error exception if available
        /// </summary>
        public Exception Exception
        {
            // Null when constructed from a message alone.
            get; private set;
        }

        #endregion Properties
    }
}
