/*
 * Tests NAACCRDictionary loading, FlatToXmlConverter and XmlToFlatConverter against the sample
 * dictionary and files, plus small XML files written to temporary paths. DictionaryFile builds a
 * local dictionary whose items get numbers and start columns from the length of their names.
 * Reader wraps a fragment in a NaaccrData root with recordType A and a registryId item. The cases
 * cover base and local items, duplicates, the XML written per line, truncated lines, round trips,
 * patients without tumors, record widths by version and record type, and the log of unknown items.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using XMLExchangePlus;
using Xunit;

namespace XMLExchangePlus.Tests
{
    public class XMLExchangePlusTests
    {
        const string Dictionary = "data/naaccr-dictionary.xml";
        static readonly XNamespace ns = "http://naaccr.org/naaccrxml";

        static string TempFile(string text)
        {
            string path = Path.GetTempFileName();
            File.WriteAllText(path, text);
            return path;
        }

        static string DictionaryFile(string version, params string[] items)
        {
            // Each item's name length sets its place: "localTwo2" has 9 characters, so it gets
            // naaccrNum 99 and startColumn 99, and "localOne" gets 98. Names must differ in length
            // to stay distinct.
            return TempFile("<NaaccrDictionary xmlns='http://naaccr.org/naaccrxml' naaccrVersion='" + version + "'><ItemDefs>"
                + string.Concat(items.Select(x => "<ItemDef naaccrNum='9" + x.Length + "' naaccrName='" + x + "' naaccrId='" + x
                + "' length='2' startColumn='" + (90 + x.Length) + "' parentXmlElement='Tumor' />")) + "</ItemDefs></NaaccrDictionary>");
        }

        static NAACCRDictionary Load(string local = "")
        {
            NAACCRDictionary dictionary = new NAACCRDictionary();
            dictionary.LoadDictionary(Dictionary, local);
            return dictionary;
        }

        static XmlToFlatConverter Reader(NAACCRDictionary dictionary, string body)
        {
            // The root carries no naaccrVersion, so records take the version from the dictionary.
            return new XmlToFlatConverter(dictionary, TempFile("<NaaccrData xmlns='http://naaccr.org/naaccrxml' recordType='A'>"
                + "<Item naaccrId='registryId'>0000001234</Item>" + body + "</NaaccrData>"));
        }

        [Fact]
        public void LoadDictionaryReadsBaseAndLocalItems()
        {
            // The local file says 999, but NAACCRVersion stays "180", and its two items bring the
            // total to 13.
            NAACCRDictionary dictionary = Load(DictionaryFile("999", "localOne", "localTwo2"));
            Assert.Equal("180", dictionary.NAACCRVersion);
            Assert.Equal(13, dictionary._dictionaryItems.Count);
            NAACCRItem site = dictionary._dictionaryItems["primarySite"];
            Assert.Equal(new object[] { 400, 80, 4, "Tumor" }, new object[] { site.ItemNumber, site.ColumnStart, site.Length, site.ParentElement });
            // The value 99 is 90 plus the nine characters of "localTwo2".
            Assert.Equal(99, dictionary._dictionaryItems["localTwo2"].ColumnStart);
        }

        [Fact]
        public void DuplicateNaaccrIdFails()
        {
            // Version 180 matches the base, so the only fault is sex, which the base already
            // defines.
            string local = DictionaryFile("180", "sex");
            Exception ex = Assert.Throws<Exception>(() => Load(local));
            Assert.Contains("Duplicate NaaccrId = sex while loading local dictionary file", ex.Message);
        }

        [Fact]
        public void FlatToXmlWritesAPatientAndTumorPerLine()
        {
            FlatToXmlConverter converter = new FlatToXmlConverter(Load(), "data/sample-flat.txt");
            // The header values and the count of 3 records are read from the flat file before any
            // XML is started.
            Assert.Equal(new[] { "A", "180", "0000001234" }, new[] { converter.RecordType, converter.NAACCRVersion, converter.RegistryId });
            Assert.Equal(3, converter.TotalRecords);
            string xml = Path.GetTempFileName();
            converter.StartDocument(xml);
            foreach (string line in File.ReadLines("data/sample-flat.txt"))
            {
                converter.Convert(line);
            }
            converter.CloseDocument();

            XElement root = XElement.Load(xml);
            Assert.Equal("A", (string)root.Attribute("recordType"));
            Assert.Equal(new[] { "A", "180", "0000001234" }, root.Elements(ns + "Item").Select(x => x.Value));
            XElement[] patients = root.Elements(ns + "Patient").ToArray();
            Assert.Equal(3, patients.Length);
            // patients[2] comes from the third flat line; each line gives one Patient with one
            // Tumor.
            Assert.Equal(new[] { "00000002", "1", "19471130", "999000002" }, patients[2].Elements(ns + "Item").Select(x => x.Value));
            Assert.Equal(new[] { "00", "20180902", "C619", "8140" }, patients[2].Element(ns + "Tumor").Elements(ns + "Item").Select(x => x.Value));
        }

        [Fact]
        public void ConvertLeavesOutItemsPastTheEndOfTheLine()
        {
            FlatToXmlConverter converter = new FlatToXmlConverter(Load(), "data/sample-flat.txt");
            string xml = Path.GetTempFileName();
            converter.StartDocument(xml);
            // The line is cut to 82 characters. primarySite needs columns 80-83, so it is dropped
            // even though it is partly present, and histology at 84 is dropped as well.
            converter.Convert(File.ReadLines("data/sample-flat.txt").First().Substring(0, 82));
            converter.CloseDocument();

            XElement tumor = XElement.Load(xml).Element(ns + "Patient").Element(ns + "Tumor");
            Assert.Equal(new[] { "sequenceNumberCentral", "dateOfDiagnosis" }, tumor.Elements(ns + "Item").Select(x => (string)x.Attribute("naaccrId")));
        }

        [Fact]
        public void XmlToFlatGivesEachTumorsRecord()
        {
            string[] records;
            using (XmlToFlatConverter converter = new XmlToFlatConverter(Load(), "data/sample.xml"))
            {
                Assert.Equal(3, converter.GetRecordsCount("data/sample.xml"));
                records = new string[3];
                int n = 0;
                while (converter.NextPatient())
                {
                    while (converter.NextTumor())
                    {
                        // The 87 columns are the sample layout's last column, so the records match
                        // the flat lines exactly.
                        records[n++] = converter.Convert(87);
                    }
                }
                // vitalStatus appears in sample.xml but not in the dictionary.
                Assert.Equal(new[] { "vitalStatus" }, converter.GetConversionLog());
            }
            Assert.Equal(File.ReadAllLines("data/sample-flat.txt"), records);
        }

        [Fact]
        public void APatientWithoutTumorsIsReadAloneAndGivesNoRecord()
        {
            // The first patient has no Tumor: NextPatient still returns true for it, and NextTumor
            // returns false at once.
            using (XmlToFlatConverter converter = Reader(Load(), "<Patient><Item naaccrId='sex'>1</Item></Patient>"
                + "<Patient><Item naaccrId='patientIdNumber'>00000002</Item><Tumor><Item naaccrId='primarySite'>C619</Item></Tumor></Patient>"))
            {
                int patients = 0;
                List<string> records = new List<string>();
                while (converter.NextPatient())
                {
                    patients++;
                    while (converter.NextTumor())
                    {
                        records.Add(converter.Convert(87));
                    }
                }
                Assert.Equal(2, patients);
                // The record lays out as: "A" in column 1, "180" in 17-19, registryId in 30-39,
                // patientIdNumber in 42-49, blanks in 50-79 and "C619" in 80-83, for 87 columns in
                // all. Sex from the first patient does not carry over into column 50.
                Assert.Equal(new[] { "A" + new string(' ', 15) + "180" + new string(' ', 10) + "0000001234  00000002" + new string(' ', 30) + "C619    " }, records);
            }
        }

        /// <summary>
        /// With no width argument, Convert sizes the record by version and record type: 24194 for
        /// 180 A and 3339 for 160 I.
        /// </summary>
        [Theory]
        [InlineData("180", "A", 24194)]
        [InlineData("160", "I", 3339)]
        public void ConvertSizesTheRecordByVersionAndRecordType(string version, string recordType, int width)
        {
            NAACCRDictionary dictionary = Load();
            dictionary.NAACCRVersion = version;
            string xml = TempFile("<NaaccrData xmlns='http://naaccr.org/naaccrxml' recordType='" + recordType + "'><Patient><Tumor>"
                + "<Item naaccrId='primarySite'>C509</Item></Tumor></Patient></NaaccrData>");
            using (XmlToFlatConverter converter = new XmlToFlatConverter(dictionary, xml))
            {
                converter.NextPatient();
                converter.NextTumor();
                string record = converter.Convert();
                Assert.Equal(width, record.Length);
                // The version written into columns 17-19 follows the NAACCRVersion set after
                // loading.
                Assert.Equal(recordType + new string(' ', 15) + version, record.Substring(0, 19));
                // Substring(79, 4) is columns 80-83.
                Assert.Equal("C509", record.Substring(79, 4));
            }
        }

        [Fact]
        public void ConvertRejectsAnUnknownVersion()
        {
            NAACCRDictionary dictionary = Load();
            // Version 150 fails at Convert, not when the reader is created or moved to a patient.
            dictionary.NAACCRVersion = "150";
            using (XmlToFlatConverter converter = Reader(dictionary, "<Patient><Tumor /></Patient>"))
            {
                converter.NextPatient();
                Exception ex = Assert.Throws<Exception>(() => converter.Convert());
                Assert.Contains("Unknown NAACCR Version: 150", ex.Message);
            }
        }

        [Fact]
        public void ConversionLogNamesEachUnknownItemOnce()
        {
            // rootOnly sits at the root, nameLast in the patient and grade in both tumors. Each is
            // logged once, in the order first met.
            using (XmlToFlatConverter converter = Reader(Load(), "<Item naaccrId='rootOnly'>1</Item><Patient><Item naaccrId='nameLast'>X</Item>"
                + "<Tumor><Item naaccrId='grade'>9</Item><Item naaccrId='primarySite'>C509</Item></Tumor>"
                + "<Tumor><Item naaccrId='grade'>1</Item></Tumor></Patient>"))
            {
                while (converter.NextPatient())
                {
                    while (converter.NextTumor())
                    {
                        converter.Convert(87);
                    }
                }
                Assert.Equal(new[] { "rootOnly", "nameLast", "grade" }, converter.GetConversionLog());
            }
        }
    }
}
