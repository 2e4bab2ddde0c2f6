using System;
namespace HMI.Core.Interfaces
{
    /// <summary>
    /// Defines a varity of log levels.
    /// </summary>
    public enum LogLevel 
    {
        /// <summary>
        /// Debug log level
        /// </summary>
        Debug,
        Verbose = Debug,
        /// <summary>
        /// Error log level
        /// </summary>
        Error,
        /// <summary>
        /// Fatal log level
        /// </summary>
        Fatal,
        /// <summary>
        /// Info log level
        /// </summary>
        Info,
        /// <summary>
        /// Warning log level
        /// </summary>
        Warning,
        Warn = Warning,
        /// <summary>
        /// Log level not defined
        /// </summary>
        NotDefined,
    };

    /// <summary>
    /// Interface for a ilogging system
    /// </summary>
    public interface ILogger
    {
        /// <summary>
        /// Writes a Message to the log.
        /// </summary>
        /// <param name="message">Message to write.</param>
        /// <param name="logLevel">Level of the message.</param>
        void Write(string message, LogLevel logLevel);

        /// <summary>
        /// Writes a Message to the log.
        /// </summary>
        /// <param name="message">Message to write.</param>
        /// <param name="logLevel">Level of the message.</param>
        /// <param name="loggerName">Name of the logger.</param>
        void Write(string message, LogLevel logLevel, string loggerName);

        /// <summary>
        /// Writes a Message to the log.
        /// </summary>
        /// <param name="message">Message to write.</param>
        /// <param name="logLevel">Level of the message.</param>
        /// <param name="ex">Exception wich should be logged</param>
        void Write(string message, LogLevel logLevel, Exception ex);

        /// <summary>
        /// Writes a Message to the log.
        /// </summary>
        /// <param name="message">Message to write.</param>
        /// <param name="logLevel">Level of the message.</param>
        /// <param name="ex">Exception wich should be logged</param>
        /// <param name="loggerName">Name of the logger.</param>
        void Write(string message, LogLevel logLevel, Exception ex, string loggerName);
    }
}
