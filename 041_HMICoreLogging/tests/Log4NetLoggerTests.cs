/*
 * Configures Log4NetLogger from a log4net XML file written at run time, logs one line per level,
 * then reads the log file back. It checks that the root level filters lines and that the pattern
 * prefixes each line with level and logger name.
 */
using System;
using System.IO;
using HMI.Core.Interfaces;
using HMI.Core.Logging;
using Xunit;

public class Log4NetLoggerTests
{
    [Fact]
    public void Write_LogsOnlyAtOrAboveTheConfiguredLevel()
    {
        // A GUID in "N" format gives each run its own folder, so lines left from earlier or
        // parallel runs cannot reach the file being checked.
        string dir = Path.Combine(Path.GetTempPath(), "hmilog_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        string logFile = Path.Combine(dir, "hmi.log");
        string config = Path.Combine(dir, "ConfigLogger.xml");
        // MinimalLock opens the file only around each write, so ReadAllText below can open it
        // while the logger still exists.
        File.WriteAllText(config,
            "<log4net>" +
            "<appender name=\"file\" type=\"log4net.Appender.FileAppender\">" +
            "<file value=\"" + logFile + "\" /><appendToFile value=\"true\" />" +
            "<lockingModel type=\"log4net.Appender.FileAppender+MinimalLock\" />" +
            "<layout type=\"log4net.Layout.PatternLayout\"><conversionPattern value=\"%level %logger %message%newline\" /></layout>" +
            "</appender>" +
            "<root><level value=\"WARN\" /><appender-ref ref=\"file\" /></root>" +
            "</log4net>");

        ILogger logger = new Log4NetLogger(config);
        logger.Write("debug line", LogLevel.Debug);
        logger.Write("verbose line", LogLevel.Verbose);
        logger.Write("info line", LogLevel.Info);
        logger.Write("warn line", LogLevel.Warn);
        logger.Write("error line", LogLevel.Error, new InvalidOperationException("boom"));
        // The string argument is expected to take the logger name's place: this line is checked
        // with "Machine" where the others show the class name.
        logger.Write("fatal line", LogLevel.Fatal, "Machine");

        string log = File.ReadAllText(logFile);
        Assert.DoesNotContain("debug line", log);
        Assert.DoesNotContain("verbose line", log);
        Assert.DoesNotContain("info line", log);
        Assert.Contains("WARN HMI.Core.Logging.Log4NetLogger warn line", log);
        Assert.Contains("ERROR HMI.Core.Logging.Log4NetLogger error line", log);
        Assert.Contains("boom", log);
        Assert.Contains("FATAL Machine fatal line", log);
    }
}
