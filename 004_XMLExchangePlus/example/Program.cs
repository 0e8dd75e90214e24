/*
 * Loads a NAACCR dictionary, writes the flat file as XML, then reads an XML file (the optional
 * fifth argument, or else the file just written) back into flat lines. The reading side goes
 * patient by patient and, inside each patient, tumor by tumor, writing one line per tumor at a
 * fixed width taken from the dictionary. It then prints each naaccrId that the reader met but the
 * dictionary lacks.
 */
using System;
using System.IO;
using System.Linq;
using XMLExchangePlus;

namespace XMLExchangePlusExample
{
    class Program
    {
        static int Main(string[] args)
        {
            if (args.Length < 4)
            {
                Console.WriteLine("usage: XMLExchangePlusExample.exe <dictionary> <flat file> <xml out> <flat out> [xml in]");
                return 1;
            }
            NAACCRDictionary dictionary = new NAACCRDictionary();
            dictionary.LoadDictionary(args[0]);

            // The converter also gets the flat file's path, separately from the lines passed to
            // Convert, and TotalRecords is read from it after closing.
            FlatToXmlConverter toXml = new FlatToXmlConverter(dictionary, args[1]);
            toXml.StartDocument(args[2]);
            foreach (string line in File.ReadLines(args[1]))
            {
                toXml.Convert(line);
            }
            toXml.CloseDocument();
            Console.WriteLine("Flat to XML: " + toXml.TotalRecords + " records written to " + args[2]);

            // Without a fifth argument, the XML just written is read back, which gives a round
            // trip.
            string xmlIn = args.Length > 4 ? args[4] : args[2];
            // Width is the last column covered by any item: an item starting at column 84 with
            // length 4 ends at 84 + 4 - 1 = 87.
            int recordLength = dictionary._dictionaryItems.Values.Max(x => x.ColumnStart + x.Length - 1);
            using (XmlToFlatConverter toFlat = new XmlToFlatConverter(dictionary, xmlIn))
            using (StreamWriter writer = new StreamWriter(args[3]))
            {
                // GetRecordsCount takes the path again and counts tumors, not patients.
                Console.WriteLine("XML to flat: " + toFlat.GetRecordsCount(xmlIn) + " tumors in " + xmlIn);
                while (toFlat.NextPatient())
                {
                    // NextTumor only moves within the current patient, so it sits inside the
                    // NextPatient loop.
                    while (toFlat.NextTumor())
                    {
                        writer.WriteLine(toFlat.Convert(recordLength));
                    }
                }
                foreach (string naaccrId in toFlat.GetConversionLog())
                {
                    Console.WriteLine("Not in the dictionary: " + naaccrId);
                }
            }
            Console.WriteLine("Flat records written to " + args[3]);
            return 0;
        }
    }
}
