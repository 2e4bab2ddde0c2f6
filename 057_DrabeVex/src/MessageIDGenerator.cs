using System;

namespace DrabeVex
{
    /// <summary>
    /// A singleton integer generator to maintain a unique ID.  Could possibly
    /// be replaced with an Int64 GUID if this is not sufficient.
    /// </summary>
    internal class MessageIDGenerator
    {
        /// <summary>
        /// returns an instance of the singleton MessageIDGenerator
        /// </summary>
        /// <returns>MessageIDGenerator singleton</returns>
        public static MessageIDGenerator GetInstance() 
        {
            if (_instance == null) 
            {
                _instance = new MessageIDGenerator();
            }
            return _instance;
        }

        /// <summary> 
        /// Hide constructor
        /// </summary>
        private MessageIDGenerator()
        {
        }

        /// <summary>
        /// Get next ID.
        /// </summary>
        /// <returns>next ID</returns>
        public UInt32 NextID() 
        {
            // Returns the current value and then advances it, so with the default start the first
            // call gives 1 and the next gives 2.
            return _currentID++;
        }

        /// <summary>
        /// Reinitialises the singleton so that the initial
        /// ID can be set by calling SetInitialID() after
        /// reinitialising.
        /// </summary>
        public static void Reset() 
        {
            // Only the instance is cleared; _currentID keeps its value, so numbering carries on
            // unless SetInitialID is called before the next GetInstance.
            _instance = null;
        }

        /// <summary>
        /// Sets the initial ID used.  Used mostly for testing.
        /// </summary>
        /// <param name="initialID">initial ID to be used.</param>
        public static void SetInitialID(UInt32 initialID) 
        {
            // The start may only change while no instance exists: before the first GetInstance or
            // after Reset.
            if (_instance != null) 
            {
                throw new MessageIDInitialiseException("MessageIDGenerator already initialised");
            }

            _currentID = initialID;
                
        }

        /// <summary>
        /// The singleton isn't created until GetInstance has been called,
        /// so the initial ID can be set via the SetInitialID method
        /// without throwing an exception.
        /// </summary>
        private static UInt32 _currentID = 1;
        

        /// <summary>
        /// Static instance of this class.
        /// </summary>
        private static MessageIDGenerator _instance = null;
        
    }
}
