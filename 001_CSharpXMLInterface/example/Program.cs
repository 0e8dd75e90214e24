/*
 * Converts a file of fixed-width records to XML, then turns an XML file back into flat lines,
 * using two separate XMLInterface objects. The first is set up with the dictionary and the output
 * path, given one line per record, then closed. The second is set up with the dictionary and an
 * input XML file, and it yields one tumor record each time ReadNextTumor returns true.
 */
using System;
using System.IO;
using CSharpXMLInterface;

namespace CSharpXMLInterfaceExample
{
    class Program
    {
        static int Main(string[] args)
        {
            // All five paths are required, so the example exits with 1 before touching any file
            // when one is missing.
            if (args.Length < 5)
            {
                Console.WriteLine("usage: CSharpXMLInterfaceExample.exe <dictionary> <flat file> <xml out> <xml in> <flat out>");
                return 1;
            }
            XMLInterface toXml = new XMLInterface();
            toXml.Initialize_FlatToXML(args[0], args[2]);
            int records = 0;
            foreach (string line in File.ReadLines(args[1]))
            {
                toXml.WriteNAACCRStringToXML(line);
                records++;
            }
            toXml.CloseXMLFile();
            Console.WriteLine("Flat to XML: " + records + " records written to " + args[2]);

            XMLInterface toFlat = new XMLInterface();
            toFlat.Initialize_XMLToFlat(args[0], args[3]);
            records = 0;
            using (StreamWriter writer = new StreamWriter(args[4]))
            {
                // ReadNextTumor moves the reader forward, and the string read next belongs to that
                // tumor, so the two calls must stay in this order.
                while (toFlat.ReadNextTumor())
                {
                    writer.WriteLine(toFlat.ReadNAACCRStringFromXML());
                    records++;
                }
            }
            // The data file is closed only after the using block has flushed and closed the flat
            // output.
            toFlat.CloseXMLDataFile();
            Console.WriteLine("XML to flat: " + records + " records from " + args[3] + " written to " + args[4]);
            return 0;
        }
    }
}
