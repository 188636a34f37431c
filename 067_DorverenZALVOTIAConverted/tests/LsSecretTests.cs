/*
 * Runs LsSecret's loading and decoding against files in a new temporary folder for each test. A
 * plain file comes back as text with its lines rejoined by the platform newline. A missing file
 * gives an empty string. A file that opens with the converted header but lacks its password line
 * throws CorruptFileException. Encoded text whose length is not a multiple of four throws
 * TextDeCryptException.
 */
using System;
using System.IO;
using Dorveren.ZALVOTIA.Converted;
using NUnit.Framework;

namespace Dorveren.ZALVOTIA.Converted.Tests
{
    /// <summary>Loading converted files: plain files pass through, converted ones are checked.</summary>
    [TestFixture]
    public class LsSecretTests
    {
        private string _folder;

        [SetUp]
        public void CreateFolder()
        {
            // A new GUID for each test keeps runs from sharing a folder, and TearDown deletes the
            // folder with everything in it.
            _folder = Path.Combine(Path.GetTempPath(), "agora-067-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_folder);
        }

        [TearDown]
        public void RemoveFolder()
        {
            Directory.Delete(_folder, true);
        }

        [Test]
        public void APlainFileIsReadAsItIsAlsoUnderItsLsxName()
        {
            File.WriteAllText(Path.Combine(_folder, "Report.LSX"), "line one\nline two\n");

            // The path carries no extension; the file is found under its .LSX name, and its "\n"
            // line ends come back as Environment.NewLine.
            string text = new LsSecret().FileLoadAndDeCrypt(Path.Combine(_folder, "Report"), "pw", false);

            Assert.AreEqual("line one" + Environment.NewLine + "line two" + Environment.NewLine, text);
            // A file that exists under no name gives an empty string, not an exception.
            Assert.AreEqual(string.Empty, new LsSecret().FileLoadAndDeCrypt(Path.Combine(_folder, "Missing"), "pw", false));
        }

        [Test]
        public void AConvertedFileWithoutAPasswordLineIsCorrupt()
        {
            string file = Path.Combine(_folder, "Report.txt");
            // The first line is the converted-file header, so the file is treated as converted and
            // then refused for its missing password line.
            File.WriteAllText(file, "/*LASAG-19630523*/\n0000\n");

            Assert.Throws<CorruptFileException>(() => new LsSecret().FileLoadAndDeCrypt(file, "pw", false));
        }

        [Test]
        public void TextWhoseLengthIsNoMultipleOfFourIsRefused()
        {
            Assert.Throws<TextDeCryptException>(() => new LsSecret().FileDeCrypt("12345"));
        }
    }
}
