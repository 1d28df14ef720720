/*
 * Tests the recognition engine wrapper over the native gardetix library. Each test gets its own
 * engine, created with a certificate registered through the library's test entry point, and its
 * own temporary folder; Dispose releases both. The helpers write small resource files, load them,
 * attach them to a structured-input recognizer and read the first candidate label. The tests cover
 * refusal of a certificate, recognition of strokes, the preconditions and state of Run, and
 * loading a file that is no resource.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using com.gardetix.engine;
using com.gardetix.text;
using Xunit;

namespace Gardetix.Tests
{
    public class RecognitionTests : IDisposable
    {
        // The stand-in engine's own test entry point: the only way it comes to accept a certificate.
        [DllImport("gardetix", CallingConvention = CallingConvention.Cdecl)]
        private static extern byte gxRegisterTestCertificate(sbyte[] certificate, UIntPtr length);

        /// <summary>
        /// The last test to create an engine uses the same eight bytes with the last byte changed,
        /// and it is refused.
        /// </summary>
        private static readonly sbyte[] certificate = { 1, 2, 3, 4, 5, 6, 7, 8 };
        /// <summary>
        /// A unique folder name per test class instance keeps each test's resource files apart.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        private readonly Engine engine;

        public RecognitionTests()
        {
            // Registration comes before Engine.Create so that the engine accepts these same bytes;
            // the returned byte is ignored.
            gxRegisterTestCertificate(certificate, (UIntPtr)certificate.Length);
            engine = Engine.Create(certificate);
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            // The engine is disposed before its resource folder is deleted.
            engine.Dispose();
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Writes "&lt;header&gt; resource" in ASCII to &lt;header&gt;.res, so Load("GXAK") gives
        /// GXAK.res containing "GXAK resource"; the last test shows that a file reading "not a
        /// resource" is refused.
        /// </summary>
        private Resource Load(string header)
        {
            string path = Path.Combine(folder, header + ".res");
            File.WriteAllBytes(path, Encoding.ASCII.GetBytes(header + " resource"));
            // EngineObject.Load returns the general engine object, which is cast to Resource.
            return (Resource)EngineObject.Load(engine, path);
        }

        /// <summary>
        /// Attaches GXAK only when alphabet is true, and always attaches GXLK; each resource is
        /// disposed right after Attach, and Source is set last.
        /// </summary>
        private StructuredInputRecognizer Recognizer(FloatStructuredInput input, bool alphabet)
        {
            StructuredInputRecognizer recognizer = StructuredInputRecognizer.Create(engine);
            if (alphabet)
                using (Resource resource = Load("GXAK")) recognizer.Attach(resource);
            // GXLK is attached in both cases, so the test without alphabet knowledge fails only
            // for the missing GXAK.
            using (Resource resource = Load("GXLK")) recognizer.Attach(resource);
            recognizer.Source = input;
            return recognizer;
        }

        /// <summary>
        /// Returns null when the result has no candidates, otherwise the first candidate's label;
        /// both the result and the iterator are disposed before returning.
        /// </summary>
        private static string Label(Recognizer recognizer)
        {
            using (RecognitionResult result = recognizer.GetResult())
            using (CandidateIterator candidates = result.Candidates)
                return candidates.AtEnd ? null : candidates.GetLabel();
        }

        [Fact]
        public void EngineRefusesACertificateItWasNotGiven()
        {
            // Only the last byte differs from the registered certificate.
            Assert.Throws<InvalidCertificateException>(() => Engine.Create(new sbyte[] { 1, 2, 3, 4, 5, 6, 7, 9 }));
        }

        [Fact]
        public void StrokesAreRecognizedIntoALabelByTheirShapes()
        {
            FloatStructuredInput input = FloatStructuredInput.Create(engine);
            StructuredInputRecognizer recognizer = Recognizer(input, true);
            input.AddStroke(new float[] { 0, 0, 0, 0 }, new float[] { 0, 10, 20, 30 });              // l
            input.AddStroke(new float[] { 20, 30, 20, 10, 20 }, new float[] { 10, 20, 30, 20, 10 }); // o
            input.AddStroke(new float[] { 35, 40 }, new float[] { 28, 28.5f });                      // .
            input.AddStroke(new float[] { 60, 90 }, new float[] { 20, 20 });                         // -
            input.AddStroke(new float[] { 95, 110 }, new float[] { 30, 0 });                         // /
            input.AddStroke(new float[] { 115, 130 }, new float[] { 0, 30 });                        // \
            // The one x gap wider than ten units, from 40 to 60, lies where the expected label has
            // its space.
            recognizer.Run();
            Assert.Equal("lo. -/\\", Label(recognizer));
        }

        [Fact]
        public void RunNeedsAlphabetKnowledgeAndSourceAndAClearBeforeRunningAgain()
        {
            FloatStructuredInput input = FloatStructuredInput.Create(engine);
            // Without GXAK, Run throws before it looks at the input.
            Assert.Throws<MissingAlphabetKnowledgeException>(() => Recognizer(input, false).Run());
            StructuredInputRecognizer recognizer = Recognizer(input, true);
            recognizer.Source = null;
            Assert.Throws<MissingSourceException>(() => recognizer.Run());
            recognizer.Source = input;
            // The input has no strokes yet, so the run succeeds with no candidate and Label gives
            // null.
            recognizer.Run();
            Assert.Null(Label(recognizer));
            // A recognizer that has already run must be cleared before it runs again.
            Assert.Throws<InvalidStateException>(() => recognizer.Run());
            // After Clear the same input stays as Source, so one vertical stroke added to it gives
            // "l".
            recognizer.Clear(false);
            input.AddStroke(new float[] { 0, 0 }, new float[] { 0, 9 });
            recognizer.Run();
            Assert.Equal("l", Label(recognizer));
        }

        [Fact]
        public void LoadRefusesDataThatIsNoResource()
        {
            // The file has a resource-like name, but its content is plain text.
            string path = Path.Combine(folder, "en_US-ak-cur.res");
            File.WriteAllText(path, "not a resource");
            Assert.Throws<UnsupportedSerializationException>(() => EngineObject.Load(engine, path));
        }
    }
}
