/*
 * Adapts log4net to the ILogger interface. The constructor loads the log4net XML configuration and
 * watches the file, so changes to it are picked up while the program runs. Every Write overload
 * funnels into WriteLog. WriteLog picks a named logger, checks through ShouldLog that the level is
 * enabled, and calls the matching log4net method, passing the exception along when given.
 */
using HMI.Core.Interfaces;
using log4net;
using log4net.Config;
using System;
using System.Reflection;
using System.IO;

namespace HMI.Core.Logging
{
	public class Log4NetLogger : ILogger
	{
		/// <summary>
		/// A relative path like this is resolved against the process's current directory, not the
		/// assembly location.
		/// </summary>
		public Log4NetLogger() : this("System\\ConfigLogger.xml")
		{
		}
		public Log4NetLogger(string logConfigFile)
		{
			FileInfo log4NetConfigFileInfo = new FileInfo(logConfigFile);
			XmlConfigurator.ConfigureAndWatch(log4NetConfigFileInfo);
		}

		public void Write(string message, LogLevel logLevel) {
			WriteLog(message, logLevel, null, string.Empty);
		}

		public void Write(string message, LogLevel logLevel, string loggerName) {
			WriteLog(message, logLevel, null, loggerName);
		}

		public void Write(string message, LogLevel logLevel, Exception ex) {
			WriteLog(message, logLevel, ex, string.Empty);
		}

		public void Write(string message, LogLevel logLevel, Exception ex, string loggerName) {
			WriteLog(message, logLevel, ex, loggerName);
		}		

		private void WriteLog(string message, LogLevel logLevel, Exception ex, string loggerName) {
			ILog logger;
			// A null, empty or whitespace name falls back to the logger named after this
			// Log4NetLogger type.
			if (string.IsNullOrWhiteSpace(loggerName))
				logger = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);
			else
				logger = LogManager.GetLogger(loggerName);

			if (!ShouldLog(logLevel, logger)) { return; }

			switch (logLevel) {
				case LogLevel.Debug:
					logger.Debug(message, ex);
					break;
				case LogLevel.Error:
					logger.Error(message, ex);
					break;
				case LogLevel.Fatal:
					logger.Fatal(message, ex);
					break;
				case LogLevel.Info:
					logger.Info(message, ex);
					break;
				case LogLevel.Warn:
					logger.Warn(message, ex);
					break;
				default:
					logger.Fatal("Level missing: " + message, ex);
					break;
			}
		}

		/// <summary>
		/// Returns false for a null logger or a level outside the five known ones, so such calls
		/// write nothing.
		/// </summary>
		private bool ShouldLog(LogLevel logLevel, ILog logger) {
			if (logger == null) { return false; }

			switch (logLevel)
			{
				case LogLevel.Debug:
					return logger.IsDebugEnabled;
				case LogLevel.Info:
					return logger.IsInfoEnabled;
				case LogLevel.Warn:
					return logger.IsWarnEnabled;
				case LogLevel.Error:
					return logger.IsErrorEnabled;
				case LogLevel.Fatal:
					return logger.IsFatalEnabled;
				default:
					return false;
			}
		}
	}
}
