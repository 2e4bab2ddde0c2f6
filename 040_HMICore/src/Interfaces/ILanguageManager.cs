using System;
using HMI.Core.Events;

namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Interface for language
    /// </summary>
    public interface ILanguageManager
    {
        /// <summary>
        /// Gets the current selected language
        /// </summary>
        string Language { get; }

        /// <summary>
        /// Saves the language
        /// </summary>
        /// <returns>true if success</returns>
        bool Save();

        /// <summary>
        /// Changes the language
        /// </summary>
        /// <param name="language">language value</param>
        /// <returns>true if success else false</returns>
        bool ChangeLanguage(string language);

        /// <summary>
        /// Returns a string
        /// </summary>
        /// <param name="id">string identification</param>
        /// <returns>string contained</returns>
        string GetText(string id);

        /// <summary>
        /// Returns a string
        /// </summary>
        /// <param name="id">string identification</param>
        /// <param name="presetText">value</param>
        /// <returns>string contained</returns>
        string GetText(string id, string presetText);

        /// <summary>
        /// Returns a string
        /// </summary>
        /// <param name="id">string identification</param>
        /// <param name="presetText">value</param>
        /// <param name="createText">If true, a new string with the setted value is created</param>
        /// <returns>string contained</returns>
        string GetText(string id, string presetText, bool createText);

        /// <summary>
        /// Sets a string valua an id
        /// </summary>
        /// <param name="id">string identification</param>
        /// <param name="text">value</param>
        void SetString(string id, string text);

        /// <summary>
        /// ChangedLanguage event
        /// </summary>
        event EventHandler<LanguageChangedEventArgs> LanguageChanged;

        /// <summary>
        /// Language error
        /// </summary>
        event EventHandler<HMI.Core.Events.ErrorEventArgs> Error;
    }
}
