using System;
using HMI.Core.Interfaces;

namespace HMI.Core.Events
{
    /// <summary>
    /// Defines a LanguageBase changed event
    /// </summary>
    public class LanguageChangedEventArgs : EventArgs
    {
        /// <summary>
        /// Gets the new language
        /// </summary>
        public string Language
        {
            // The setter is private, so the value is fixed at construction and handlers all see
            // the same language. It is stored as given, with no check for null.
            get;
            private set;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="changedLanguage">new language</param>
        public LanguageChangedEventArgs(string changedLanguage)
        {
            this.Language = changedLanguage;
        }
    }
}
