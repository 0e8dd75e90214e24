/*
 * Loads an edits metafile and prints its edit sets as tag and name pairs. It then picks an edit
 * set (the optional third argument, or else the first one listed) and the first record layout. It
 * loads that pair once and runs the edit set on each line of the flat file, printing every failing
 * edit with the fields it checked.
 */
using System;
using System.IO;
using TaldaDor.Edits;

namespace TaldaDorEditsExample
{
    class Program
    {
        static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.WriteLine("usage: TaldaDorEditsExample.exe <metafile> <flat file> [edit set tag]");
                return 1;
            }
            EditsEngine engine = new EditsEngine();
            // Every later lookup and run uses the metafile that Initialize opened.
            engine.Initialize(args[0]);

            Console.WriteLine("Edit sets:");
            foreach (string name in engine.GetEditsets())
            {
                Console.WriteLine("  " + engine.GetEditsetTagByName(name) + "  " + name);
            }
            // GetEditsets returns names, so the first name is turned into a tag here, because
            // LoadEditset and RunEditset take tags.
            string editset = args.Length > 2 ? args[2] : engine.GetEditsetTagByName(engine.GetEditsets()[0]);
            string layout = engine.GetLayoutTagByName(engine.GetRecordLayouts()[0]);
            // The edit set and the layout are loaded together once, before any record is run.
            engine.LoadEditset(editset, layout);
            Console.WriteLine("Running " + editset + " (" + engine.GetEdits(editset).Count + " edits) with layout " + layout);

            int record = 0;
            foreach (string line in File.ReadLines(args[1]))
            {
                // Records are numbered from 1 in the output, so the first line is "Record 1".
                record++;
                // The final 0 is the edit-options argument passed to the engine for each record.
                var errors = engine.RunEditset(editset, layout, line, 0);
                Console.WriteLine("Record " + record + ": " + errors.Count + " errors");
                foreach (EditError error in errors)
                {
                    Console.WriteLine("  " + error.MsgType + " " + error.EditName + ": " + error.Message);
                    foreach (ErrorField field in error.ErrorFields)
                    {
                        Console.WriteLine("    " + field.FieldName + " [" + field.FieldNumber + "] at " + field.StartPos + ": '" + field.Value + "'");
                    }
                }
            }
            return 0;
        }
    }
}
