/*
 * Tests InputRecognition and the OCR_Downloader dialog. The certificate sits in a private static
 * field that the tests set by reflection. Dispose puts an empty array there, deletes the two
 * registry values under the settings key that the tests touch, and removes the test's application
 * data folder and server folder. Recognition is checked with a certificate the native library was
 * never given, then behind a registered test certificate. Downloading runs against a local python3
 * script that serves a temporary folder, once with a file missing and once with both files
 * present.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using com.gardetix.engine;
using Microsoft.Win32;
using PenRecognize;
using Xunit;

namespace PenRecognize.Tests
{
    public class PenRecognizeTests : IDisposable
    {
        // The stand-in engine's own test entry point: the only way it comes to accept a certificate.
        [DllImport("gardetix", CallingConvention = CallingConvention.Cdecl)]
        private static extern byte gxRegisterTestCertificate(sbyte[] certificate, UIntPtr length);

        // The key Miralix reads its settings from (Miralix Module1.GetRegistryKey).
        private static readonly string SettingsKey = Environment.Is64BitOperatingSystem
            ? @"Software\Wow6432Node\PNF\Miralix\Settings" : @"Software\PNF\Miralix\Settings";

        /// <summary>
        /// Looked up once by name; because it is static, SetValue and GetValue take null as the
        /// target.
        /// </summary>
        private static readonly FieldInfo certificate =
            typeof(InputRecognition).Assembly.GetType("PenRecognize.certificates").GetField("m_certificate", BindingFlags.NonPublic | BindingFlags.Static);

        /// <summary>
        /// A unique application name per instance keeps each test's application data folder apart,
        /// and Dispose deletes it.
        /// </summary>
        private readonly string application = "PenRecognizeTests" + Guid.NewGuid().ToString("N");
        private readonly string serverFolder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            certificate.SetValue(null, new sbyte[0]);
            // CreateSubKey opens the key or creates it, and DeleteValue with false does not throw
            // when a value is absent.
            using (RegistryKey settings = Registry.CurrentUser.CreateSubKey(SettingsKey))
            {
                settings.DeleteValue("OCRDownloadHost", false);
                settings.DeleteValue("OCRLang", false);
            }
            string appData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), application);
            if (Directory.Exists(appData)) Directory.Delete(appData, true);
            if (Directory.Exists(serverFolder)) Directory.Delete(serverFolder, true);
        }

        [Fact]
        public void RecognitionRefusesTheCertificateThatShipsWithIt()
        {
            // This test registers no certificate with the native library, so engine creation
            // inside InitRecognition is refused.
            InputRecognition recognition = new InputRecognition(null, "English", application);
            Assert.Throws<InvalidCertificateException>(() => recognition.InitRecognition());
        }

        [Fact]
        public void BehindATestCertificateStrokesBecomeTextRunAfterRun()
        {
            sbyte[] testCertificate = { 3, 1, 4, 1, 5, 9, 2, 6 };
            // The same bytes go to the native library and to the field the recognizer reads, so
            // the two agree.
            gxRegisterTestCertificate(testCertificate, (UIntPtr)testCertificate.Length);
            certificate.SetValue(null, testCertificate);
            InputRecognition recognition = new InputRecognition(null, "English", application);
            // Only the folder of the cursive resource is created, so the text resource written
            // next must share it or find its folder already present.
            Directory.CreateDirectory(Path.GetDirectoryName(recognition.GetCurResourcePath));
            // The resource contents start with the GXAK and GXLK headers.
            File.WriteAllText(recognition.GetCurResourcePath, "GXAK cursive alphabet knowledge");
            File.WriteAllText(recognition.GetTextResourcePath, "GXLK lexicon");
            Assert.True(recognition.InitRecognition());

            // A vertical run of two points from (10, 0) to (10, 30) is made into one object and
            // read as "l".
            recognition.SetPoint(10, 0);
            recognition.SetPoint(10, 30);
            recognition.MakeObject();
            recognition.Start();
            Assert.Equal("l", recognition.GetText);

            // The second text is recognized from its own ink alone.
            foreach (var (x, y) in new[] { (20f, 10f), (30f, 20f), (20f, 30f), (10f, 20f), (20f, 10f) })
                recognition.SetPoint(x, y);
            // Five points trace a closed diamond around (20, 20), which is read as "o".
            recognition.MakeObject();
            recognition.Start();
            Assert.Equal("o", recognition.GetText);
            recognition.Dispose();
        }

        [Fact]
        public void DownloadGivesCancelForAFileMissingOnTheServerThenWritesBothFilesAndTheLanguageMiralixReads()
        {
            // The server layout is download/ios/hwr/03_de_DE; only the text file exists at first.
            string languageFolder = Path.Combine(serverFolder, "download", "ios", "hwr", "03_de_DE");
            Directory.CreateDirectory(languageFolder);
            // The cursive file is 9004 bytes and the text file 5004 bytes.
            byte[] cur = Encoding.ASCII.GetBytes("GXAK" + new string('c', 9000));
            byte[] text = Encoding.ASCII.GetBytes("GXLK" + new string('t', 5000));
            File.WriteAllBytes(Path.Combine(languageFolder, "de_DE-lk-text.res"), text);

            // serve.py is expected beside the test assembly; both paths are quoted to survive
            // spaces.
            string script = Path.Combine(Path.GetDirectoryName(typeof(PenRecognizeTests).Assembly.Location), "serve.py");
            using (Process server = Process.Start(new ProcessStartInfo("python3", $"\"{script}\" \"{serverFolder}\"")
                   { UseShellExecute = false, RedirectStandardOutput = true }))
            {
                try
                {
                    // The script's first line of output is taken as its port.
                    string port = server.StandardOutput.ReadLine();
                    using (RegistryKey settings = Registry.CurrentUser.CreateSubKey(SettingsKey))
                        settings.SetValue("OCRDownloadHost", "127.0.0.1:" + port);

                    // Download_Dialog runs these after the WPF language chooser, which does not run under Mono: it stores
                    // the language only when the download gives OK.
                    InputRecognition recognition = new InputRecognition(null, "German", application);
                    // A fresh dialog runs on each call; the timer fires on a pool thread every 500
                    // ms after a 500 ms start, so each form is closed through BeginInvoke, and the
                    // timer stops when disposed with the dialog.
                    Func<DialogResult> download = () =>
                    {
                        using (OCR_Downloader dialog = new OCR_Downloader(null, recognition.GetTextResourcePath, recognition.GetCurResourcePath))
                        // The message box of a file the server lacks is closed, as its user would (forms that come and go
                        // meanwhile are left to the next tick).
                        using (new System.Threading.Timer(_ =>
                        {
                            try { foreach (Form box in Application.OpenForms) if (box != dialog) box.BeginInvoke((Action)box.Close); }
                            catch (InvalidOperationException) { }
                        }, null, 500, 500))
                            return dialog.ShowDialog();
                    };
                    // The second file (the alphabet knowledge) is missing on the server.
                    Assert.Equal(DialogResult.Cancel, download());
                    // The cancelled download leaves no cursive file at its path.
                    Assert.False(File.Exists(recognition.GetCurResourcePath));

                    // With the missing file now in place, the same download returns OK.
                    File.WriteAllBytes(Path.Combine(languageFolder, "de_DE-ak-cur.res"), cur);
                    Assert.Equal(DialogResult.OK, download());
                    // The private SetRegistry receives the first two characters of GetOCRLang, and
                    // the registry then reads "German", so SetRegistry stores the language name
                    // for that prefix.
                    typeof(InputRecognition).GetMethod("SetRegistry", BindingFlags.NonPublic | BindingFlags.Instance)
                        .Invoke(recognition, new object[] { recognition.GetOCRLang.Substring(0, 2) });

                    Assert.Equal(cur, File.ReadAllBytes(recognition.GetCurResourcePath));
                    Assert.Equal(text, File.ReadAllBytes(recognition.GetTextResourcePath));
                    using (RegistryKey settings = Registry.CurrentUser.OpenSubKey(SettingsKey))
                        Assert.Equal("German", settings.GetValue("OCRLang"));
                }
                finally
                {
                    // In finally, so the server never outlives a failed assertion.
                    server.Kill();
                }
            }
        }
    }
}
