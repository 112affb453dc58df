/*
 * Tests for FlagsSettings, NorteRenMisc and XmlFileData, each run against a fresh temporary
 * application data folder. The folder is chosen through XDG_CONFIG_HOME, so every path these
 * classes compute falls under it. One test runs the example program in a separate mono process to
 * see NorteRenMisc inside a real ASP.NET request.
 */
using System;
using System.Diagnostics;
using System.IO;
using PridaDex;
using Xunit;

namespace PridaDex.Tests
{
    /// <summary>
    /// xUnit builds a new instance for each test, so the constructor and Dispose give every test
    /// its own folder and delete it with all its contents afterwards.
    /// </summary>
    public class PridaDexTests : IDisposable
    {
        // Mono takes the application data folder from XDG_CONFIG_HOME; each test gets its own.
        private readonly string appData = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());

        public PridaDexTests()
        {
            Directory.CreateDirectory(appData);
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", appData);
        }

        public void Dispose()
        {
            Directory.Delete(appData, true);
        }

        [Fact]
        public void SettersSwitchOneFlagAndKeepTheOthers()
        {
            // 5 is 101 in binary, and setting flag 2 gives 111, which is 7. Clearing flag 1 from 7
            // gives 110, which is 6, and the other bits stay as they were.
            Assert.Equal((ShowOption)7, FlagsSettings.SetShowOption((ShowOption)5, (ShowOption)2, true));
            Assert.Equal((ShowOption)6, FlagsSettings.SetShowOption((ShowOption)7, (ShowOption)1, false));
            Assert.Equal((CommonSendOptions)7, FlagsSettings.SetCommonSendOptions((CommonSendOptions)5, (CommonSendOptions)2, true));
            Assert.Equal((CommonSendOptions)6, FlagsSettings.SetCommonSendOptions((CommonSendOptions)7, (CommonSendOptions)1, false));
            Assert.Equal((ExceptionDialogOptions)7, FlagsSettings.SetExceptionDialogOptions((ExceptionDialogOptions)5, (ExceptionDialogOptions)2, true));
            Assert.Equal((ExceptionDialogOptions)6, FlagsSettings.SetExceptionDialogOptions((ExceptionDialogOptions)7, (ExceptionDialogOptions)1, false));
            Assert.Equal((LogOptions)7, FlagsSettings.SetLogOptions((LogOptions)5, (LogOptions)2, true));
            Assert.Equal((LogOptions)6, FlagsSettings.SetLogOptions((LogOptions)7, (LogOptions)1, false));
        }

        [Fact]
        public void DataFoldersLieUnderTheApplicationDataFolder()
        {
            // The expected paths use backslashes and end with one, appended straight onto the
            // folder taken from XDG_CONFIG_HOME.
            Assert.Equal(appData + "\\NorteRen for Visual Studio\\", NorteRenMisc.GetNorteRenDataFolder());
            Assert.Equal(appData + "\\NorteRen for Visual Studio\\Collections\\", NorteRenMisc.GetNorteRenCollectionsFolder());
            Assert.Equal(appData + "\\NorteRen\\", NorteRenMisc.GetNorteRenForDelphiDataFolder());
        }

        [Fact]
        public void RealFileNameLandsInTheCreatedDataFolderOrStaysAsGiven()
        {
            // Only the file name part of the argument is kept, placed in the data folder, and the
            // call creates that folder, as the next assert checks.
            Assert.Equal(NorteRenMisc.GetNorteRenDataFolder() + "layout.xml", NorteRenMisc.GetRealFileName("some/where/layout.xml"));
            Assert.True(Directory.Exists(Path.Combine(appData, "NorteRen for Visual Studio")));

            // Under a plain file no folder can be made.
            File.WriteAllText(Path.Combine(appData, "file"), "");
            // With the config home under a regular file, the data folder cannot be created, and
            // GetRealFileName then returns its argument unchanged.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(appData, "file/config"));
            Assert.Equal("some/where/layout.xml", NorteRenMisc.GetRealFileName("some/where/layout.xml"));
        }

        [Fact]
        public void OutsideARequestThereIsNoAspNetApp()
        {
            Assert.False(NorteRenMisc.IsAspNetApp());
            // Outside a hosted request the root is the empty string, not null.
            Assert.Equal("", NorteRenMisc.AspNetAppRoot());
        }

        [Fact]
        public void InsideARequestTheExampleSeesItsApplicationFolder()
        {
            // The test climbs four levels up from its output folder to reach the example project
            // folder, whose bin holds the built example.
            string example = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../example/"));
            ProcessStartInfo start = new ProcessStartInfo("mono", "\"" + example + "bin/PridaDexExample.exe\" layout.xml");
            start.UseShellExecute = false;
            start.RedirectStandardOutput = true;
            using (Process process = Process.Start(start))
            {
                string output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                Assert.Contains("IsAspNetApp: True\n", output);
                // The expected root ends with a separator because example was built with a
                // trailing slash.
                Assert.Contains("AspNetAppRoot: " + example + "\n", output);
            }
        }

        [Fact]
        public void LayoutFileReadsItsFieldsAndSavesThemBack()
        {
            string file = Path.Combine(appData, "layout.xml");
            File.WriteAllLines(file, new[] { "<?xml version=\"1.0\" ?>", "<AdvancedDialogLayout xmlns=\"AdvancedDialogLayout\">", "\t<Width>300</Width>", "\t<Top>10</Top>", "</AdvancedDialogLayout>" });
            XmlFileData data = new XmlFileData(file);
            Assert.Equal("300", data["Width"]);
            // A field missing from the file reads as the empty string.
            Assert.Equal("", data["Height"]);

            data["Width"] = "640";
            data["Height"] = "480";
            data.Save();
            // The header and root element are written once each, not read back as fields.
            Assert.Equal(6, File.ReadAllLines(file).Length);
            XmlFileData read = new XmlFileData(file);
            Assert.Equal("640", read["Width"]);
            Assert.Equal("480", read["Height"]);
            // Top was never set, yet it survives the save.
            Assert.Equal("10", read["Top"]);
        }

        [Fact]
        public void AbsentLayoutFileStartsEmptyAndSaveCreatesIt()
        {
            string file = Path.Combine(appData, "new.xml");
            // A missing file is not an error; fields read empty until Save creates the file.
            XmlFileData data = new XmlFileData(file);
            Assert.Equal("", data["Width"]);
            data["Width"] = "300";
            data.Save();
            Assert.Equal("300", new XmlFileData(file)["Width"]);
        }
    }
}
