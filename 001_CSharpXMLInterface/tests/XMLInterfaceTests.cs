/*
 * Runs the built example program as a child process under mono on the sample dictionary and flat
 * file, then checks the XML it wrote and the flat lines it read back. Run creates two temporary
 * files, the XML output and the flat output, and passes them with the input XML in the order the
 * example's usage line expects. It fails the test with the child's stderr text when the exit code
 * is not zero. The tests cover the header and patient layout, a full round trip, and an item that
 * is missing from the XML.
 */
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace CSharpXMLInterface.Tests
{
    public class XMLInterfaceTests
    {
        /// <summary>
        /// Elements must be looked up with this namespace; a bare local name would match nothing in
        /// the written XML.
        /// </summary>
        static readonly XNamespace ns = "http://naaccr.org/naaccrxml";

        // Runs the example: the data/ flat file to XML, then xmlIn to flat records.
        static string[] Run(string xmlIn, out XElement xmlOut)
        {
            string xml = Path.GetTempFileName(), flat = Path.GetTempFileName();
            // The arguments are dictionary, flat input, XML out, XML in and flat out, matching the
            // positions in args that the example reads.
            ProcessStartInfo start = new ProcessStartInfo("mono", "CSharpXMLInterfaceExample.exe data/naaccr-dictionary.xml data/sample-flat.txt "
                + xml + " " + xmlIn + " " + flat) { UseShellExecute = false, RedirectStandardError = true };
            using (Process process = Process.Start(start))
            {
                // Reading stderr to the end before WaitForExit keeps the child from blocking on a
                // full pipe.
                string errors = process.StandardError.ReadToEnd();
                process.WaitForExit();
                Assert.True(process.ExitCode == 0, errors);
            }
            xmlOut = XElement.Load(xml);
            return File.ReadAllLines(flat);
        }

        [Fact]
        public void FlatToXmlWritesTheHeaderOnceThenAPatientAndTumorPerRecord()
        {
            XElement root;
            // Only the XML written from the flat file is inspected here, but Run still needs a
            // readable input XML for the second pass.
            Run("data/sample.xml", out root);
            Assert.Equal("A", (string)root.Attribute("recordType"));
            Assert.Equal(new[] { "A", "180", "0000001234" }, root.Elements(ns + "Item").Select(x => x.Value));
            XElement[] patients = root.Elements(ns + "Patient").ToArray();
            Assert.Equal(3, patients.Length);
            // patients[1] is the second flat line; each line becomes its own Patient holding one
            // Tumor.
            Assert.Equal(new[] { "00000001", "2", "19520304", "999000001" }, patients[1].Elements(ns + "Item").Select(x => x.Value));
            Assert.Equal(new[] { "02", "20180620", "C341", "8140" }, patients[1].Elements(ns + "Tumor").Single().Elements(ns + "Item").Select(x => x.Value));
        }

        [Fact]
        public void XmlToFlatGivesEachTumorOnceThenStopsAtTheEnd()
        {
            XElement root;
            // Each item at the layout's position; the SSN (item 1670, columns 59-67) is left blank.
            string[] expected = File.ReadAllLines("data/sample-flat.txt").Select(x => x.Substring(0, 58) + new string(' ', 9) + x.Substring(67)).ToArray();
            Assert.Equal(expected, Run("data/sample.xml", out root));
        }

        [Fact]
        public void AnItemTheFileLacksIsBlank()
        {
            XElement root;
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "<NaaccrData xmlns='http://naaccr.org/naaccrxml' recordType='A'><Item naaccrId='recordType'>A</Item>"
                + "<Patient><Item naaccrId='sex'>1</Item><Tumor><Item naaccrId='primarySite'>C619</Item></Tumor></Patient></NaaccrData>");
            // The record has 87 columns: "A" in column 1, blanks in 2-49, sex "1" in column 50,
            // blanks in 51-79, "C619" in 80-83 and blanks in 84-87. Every item the file lacks
            // stays as spaces.
            Assert.Equal(new[] { "A" + new string(' ', 48) + "1" + new string(' ', 29) + "C619    " }, Run(file, out root));
        }
    }
}
