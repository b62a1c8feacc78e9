/*
 * Checks that Logger writes console lines prefixed with its source name, filters events by its
 * numeric trace level, and cuts long messages to a fixed length.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using EvteTo.MP.RestBase.Shared.Services;
using Xunit;

namespace EvteTo.Tests.Shared
{
    public class LoggerTests
    {
        [Fact]
        public void Traces_with_the_prefix_at_the_set_level()
        {
            var console = new StringWriter();
            TextWriter before = Console.Out;
            // Console.Out is redirected only while the constructor runs. The later traces still
            // reach the StringWriter, so the logger keeps the writer current at construction.
            Console.SetOut(console);
            Logger logger;
            try
            {
                logger = new Logger("EvteTo.Tests", "Application", 3, Guid.Empty, Guid.Empty);
            }
            finally
            {
                Console.SetOut(before);
            }

            logger.TraceEvent(TraceEventType.Error, 7, "disk {0} full", "C:");
            // At level 3 Information is filtered out. After SetTraceLevel(4) the next Information
            // event is written.
            logger.TraceEvent(TraceEventType.Information, 8, "hidden at Warning");
            logger.SetTraceLevel(4);
            logger.TraceEvent(TraceEventType.Information, 9, new string('x', 40000));
            logger.SetTraceLevel(7);

            // Other tests running meanwhile may write to the console too: keep this source's lines.
            string[] lines = console.ToString().Split(new[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries)
                .Where(l => l.StartsWith("EvteTo.Tests ")).ToArray();
            Assert.Equal(2, lines.Length);
            Assert.Equal("EvteTo.Tests Error: 7 : [Pid:" + Process.GetCurrentProcess().Id + "][Instance:" + Guid.Empty + "][Correlation:" + Guid.Empty + "]disk C: full", lines[0]);
            // The message has 40000 characters, yet the text from the first '[' (the Pid header
            // plus message) is exactly 30000 long.
            Assert.Equal(30000, lines[1].Length - lines[1].IndexOf('['));
            Assert.Equal(7, logger.TraceLevel);
            Assert.Equal("EvteTo.Tests", logger.EventLogSource);
        }
    }
}
