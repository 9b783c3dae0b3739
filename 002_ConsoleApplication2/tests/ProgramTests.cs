using System;
using System.Diagnostics;
using System.IO;
using System.Xml;
using Xunit;

namespace ConsoleApplication2.Tests
{
    // Starts the built ConsoleApplication2.exe with mono as the README does, with its
    // application-data folder at a folder of the test's own.
    public class ProgramTests : IDisposable
    {
        readonly string config = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());

        string TriggersFile => Path.Combine(config, "Travelport", "Smartpoint", "QuickCommandsTriggers.xml");

        public void Dispose()
        {
            if (Directory.Exists(config))
                Directory.Delete(config, true);
        }

        void Write(string xml)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(TriggersFile));
            File.WriteAllText(TriggersFile, xml);
        }

        string Run()
        {
            var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ConsoleApplication2.exe");
            var start = new ProcessStartInfo("mono", "\"" + exe + "\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            start.EnvironmentVariables["XDG_CONFIG_HOME"] = config;
            using (var process = Process.Start(start))
            {
                var output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return output;
            }
        }

        [Fact]
        public void FirstRunAddsTheCommandAndSecondRunFindsIt()
        {
            Write("<QuickCommands><Command Name=\"Existing\"><Type>Browser</Type></Command></QuickCommands>");

            Assert.Equal("", Run());

            var doc = new XmlDocument();
            doc.Load(TriggersFile);
            var added = doc.SelectNodes("/QuickCommands/Command[@Name='ScreenMeet']");
            Assert.Equal(1, added.Count);
            Assert.Equal(10, added[0].ChildNodes.Count);
            Assert.Equal("#SM", added[0]["RegExp"].InnerText);
            Assert.Equal(1, doc.SelectNodes("/QuickCommands/Command[@Name='Existing']").Count);

            var saved = File.ReadAllText(TriggersFile);
            Assert.Equal("ScreenMeet found", Run().Trim());
            Assert.Equal(saved, File.ReadAllText(TriggersFile));
        }

        [Fact]
        public void FileWithAnotherRootIsLeftUnchanged()
        {
            const string xml = "<Triggers><Command Name=\"Existing\" /></Triggers>";
            Write(xml);

            Assert.Equal("", Run());
            Assert.Equal(xml, File.ReadAllText(TriggersFile));
        }

        [Fact]
        public void MissingFilePrintsTheExceptionAndWritesNothing()
        {
            Assert.Contains("NotFoundException", Run());
            Assert.False(Directory.Exists(config));
        }
    }
}
