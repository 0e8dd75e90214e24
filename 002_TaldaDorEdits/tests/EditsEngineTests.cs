/*
 * Tests EditsEngine against the sample.smf metafile, using the first sample flat record and a copy
 * of it with Sex and Primary Site blanked. The cases cover both Initialize overloads and their
 * failure, lookups between names and tags, reading metafile tables through SQL cursors, running
 * whole edit sets and single-field edits, and suppressing or re-enabling edits per edit set.
 * Failures are checked by the exact exception message or the exact returned string. Each test
 * opens its own engine through Open, so no suppression or loaded set carries over from one test to
 * another.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using TaldaDor.Edits;
using Xunit;

namespace TaldaDor.Edits.Tests
{
    public class EditsEngineTests
    {
        /// <summary>
        /// This record passes every edit in the sample edit sets, which makes it the baseline for
        /// the error cases.
        /// </summary>
        static readonly string Full = File.ReadLines("data/sample-flat.txt").First();
        // Sex (column 50) and Primary Site (columns 80-83) blank
        static readonly string Blanks = Full.Substring(0, 49) + " " + Full.Substring(50, 29) + "    " + Full.Substring(83);

        /// <summary>
        /// The one-argument Initialize throws on failure, as the missing-file test shows, so Open
        /// needs no status check.
        /// </summary>
        static EditsEngine Open()
        {
            EditsEngine engine = new EditsEngine();
            engine.Initialize("sample.smf");
            return engine;
        }

        /// <summary>
        /// The order of errors is kept, so an assertion on Names also checks the order in which
        /// edits are reported.
        /// </summary>
        static string[] Names(List<EditError> errors)
        {
            return errors.Select(x => x.EditName).ToArray();
        }

        [Fact]
        public void InitializeOpensTheMetafileInBothForms()
        {
            int version = 0;
            // The three-argument overload returns 0 on success and reports the version, 18,
            // through ref; the 500-space builder is its error buffer.
            Assert.Equal(0, new EditsEngine().Initialize("sample.smf", ref version, new StringBuilder(new string(' ', 500))));
            Assert.Equal(18, version);
            Assert.Single(Open().GetRecordLayouts());
        }

        [Fact]
        public void InitializeFailsOnAMissingFile()
        {
            // Both overloads throw with the same message rather than returning an error code.
            Exception ex = Assert.Throws<Exception>(() => new EditsEngine().Initialize("missing.smf"));
            Assert.Equal("Cannot open metafile missing.smf", ex.Message);
            int version = 0;
            ex = Assert.Throws<Exception>(() => new EditsEngine().Initialize("missing.smf", ref version, new StringBuilder(new string(' ', 500))));
            Assert.Equal("Cannot open metafile missing.smf", ex.Message);
        }

        [Fact]
        public void ListsAndLooksUpLayoutsEditSetsAndEdits()
        {
            EditsEngine engine = Open();
            Assert.Equal(new[] { "Sample NAACCR 18 Layout" }, engine.GetRecordLayouts());
            Assert.Equal(new[] { "Sample Incidence Edits", "Sample Single-Field Edits" }, engine.GetEditsets());
            Assert.Equal(new[] { "Sex (SAMPLE)", "Date of Birth (SAMPLE)", "Primary Site (SAMPLE)", "Sequence Number--Central (SAMPLE)" }, engine.GetEdits("ES002"));
            // Primary Site is checked by two edits: its single-field edit N0003 and the
            // multi-field edit N0005.
            Assert.Equal(new[] { "N0003", "N0005" }, engine.GetEditTagsByFieldName("Primary Site"));
            Assert.Equal(new[] { "N0002", "N0006" }, engine.GetEditTagsByFieldNumber(240));
            Assert.Equal("Sex (SAMPLE)", engine.GetEditNameByTag("N0001"));
            Assert.Equal("N0001", engine.GetEditTagByName("Sex (SAMPLE)"));
            Assert.Equal("Sample NAACCR 18 Layout", engine.GetLayoutNameByTag("SAMPLE18"));
            Assert.Equal("SAMPLE18", engine.GetLayoutTagByName("Sample NAACCR 18 Layout"));
            Assert.Equal("Sample Incidence Edits", engine.GetEditsetNameByTag("ES001"));
            Assert.Equal("ES002", engine.GetEditsetTagByName("Sample Single-Field Edits"));
            Assert.Equal("Sex must not be blank", engine.GetEditDescriptionByName("Sex (SAMPLE)"));
            // An unknown name yields an empty string rather than an exception.
            Assert.Equal("", engine.GetEditTagByName("Registry's Edit"));
        }

        [Fact]
        public void ReadsMetafileTables()
        {
            EditsEngine engine = Open();
            // Columns take the names in the select list, and rows follow the query's order.
            DataTable fields = engine.GetCursorData("select FieldNumber, FieldName from EE_Fields where FieldLength = 8 order by FieldNumber");
            Assert.Equal(new[] { "FieldNumber", "FieldName" }, fields.Columns.Cast<DataColumn>().Select(x => x.ColumnName));
            Assert.Equal(new[] { "20:Patient ID Number", "240:Date of Birth", "390:Date of Diagnosis" }, fields.Rows.Cast<DataRow>().Select(x => x[0] + ":" + x[1]));
            // A query with no matches gives a table with no rows, not null.
            Assert.Empty(engine.GetCursorData("select EditTag from EE_Edits where EditTag = 'none'").Rows);

            // The second call returns the same seven names, so repeated calls do not pile up
            // duplicates.
            engine.GetTableNames();
            Assert.Equal(new[] { "EE_Fields", "EE_Layouts", "EE_LayoutFieldsPivot", "EE_Edits", "EE_EditSets", "EE_EditFieldsPivot", "EE_EditSetEditsPivot" }, engine.GetTableNames());

            List<TableColumn> columns = engine.GetTableStructure("EE_Edits");
            Assert.Equal(new[] { "PKey", "EditTag", "EditName", "Description", "IsMultiField" }, columns.Select(x => x.FieldName));
            Assert.Equal(new[] { "INTEGER", "TEXT" }, columns.Take(2).Select(x => x.DataType));
            // PKey is reported nullable and EditTag is not.
            Assert.Equal(new[] { true, false }, columns.Take(2).Select(x => x.Nullable));
            // The default value comes back as text, here "0" for IsMultiField.
            Assert.Equal("0", columns[4].Default);

            DataTable sets = engine.GetTableData("EE_EditSets");
            // Each row's items are PKey, tag and name, joined with spaces.
            Assert.Equal(new[] { "1 ES001 Sample Incidence Edits", "2 ES002 Sample Single-Field Edits" }, sets.Rows.Cast<DataRow>().Select(x => string.Join(" ", x.ItemArray)));
        }

        [Fact]
        public void GetCursorDataFailsOnBadSql()
        {
            // The SQL error from the engine becomes the exception message unchanged.
            Exception ex = Assert.Throws<Exception>(() => Open().GetCursorData("select nosuchcolumn from EE_Edits"));
            Assert.Equal("no such column: nosuchcolumn", ex.Message);
        }

        [Fact]
        public void RunEditsetReportsFailingEditsWithTheirFields()
        {
            EditsEngine engine = Open();
            engine.LoadEditset("ES001", "SAMPLE18");
            Assert.Empty(engine.RunEditset("ES001", "SAMPLE18", Full, 0));

            List<EditError> errors = engine.RunEditset("ES001", "SAMPLE18", Blanks, 0);
            // Three edits fail on the blanked record. Sex and Primary Site fail their single-field
            // edits, and the multi-field edit fails because site is blank while histology is 8500.
            Assert.Equal(new[] { "Sex (SAMPLE)", "Primary Site (SAMPLE)", "Primary Site, Histologic Type ICD-O-3 (SAMPLE)" }, Names(errors));
            Assert.Equal("Primary Site and Histologic Type ICD-O-3 must both be given", errors[2].Message);
            Assert.Equal("ERROR", errors[2].MsgType);
            // StartPos is the 1-based column: Primary Site starts at 80, and Histologic Type
            // follows at 84.
            Assert.Equal(new[] { "Primary Site 400 80 Alphanumeric '    '", "Histologic Type ICD-O-3 522 84 Numeric '8500'" },
                errors[2].ErrorFields.Select(x => x.FieldName + " " + x.FieldNumber + " " + x.StartPos + " " + x.DataType + " '" + x.Value + "'"));
            // ES002 holds only single-field edits, so the multi-field failure does not appear.
            Assert.Equal(new[] { "Sex (SAMPLE)", "Primary Site (SAMPLE)" }, Names(engine.RunEditset("ES002", "SAMPLE18", Blanks, 0)));
        }

        [Fact]
        public void RunEditsetFailsOnAnUnknownEditSetOrLayout()
        {
            EditsEngine engine = Open();
            // Unknown tags throw even when no LoadEditset call came first.
            Assert.Equal("No edit set ES999 in the metafile", Assert.Throws<Exception>(() => engine.RunEditset("ES999", "SAMPLE18", Full, 0)).Message);
            Assert.Equal("No layout NONE in the metafile", Assert.Throws<Exception>(() => engine.RunEditset("ES001", "NONE", Full, 0)).Message);
        }

        [Fact]
        public void RunSingleFieldEditRunsTheFieldsSingleFieldEdit()
        {
            EditsEngine engine = Open();
            // Only the single-field edit of the named field runs. Date of Birth is present in the
            // record, so its run gives no errors.
            List<EditError> errors = engine.RunSingleFieldEdit("ES001", "SAMPLE18", Blanks, "Primary Site");
            Assert.Equal(new[] { "Primary Site (SAMPLE)" }, Names(errors));
            Assert.Equal("Primary Site must not be blank", errors[0].Message);
            Assert.Empty(engine.RunSingleFieldEdit("ES001", "SAMPLE18", Blanks, "Date of Birth"));
            Exception ex = Assert.Throws<Exception>(() => engine.RunSingleFieldEdit("ES001", "NONE", Blanks, "Primary Site"));
            // Errors from this method are wrapped with the prefix "Error running
            // RunSingleFieldEdit: ".
            Assert.Equal("Error running RunSingleFieldEdit: No layout NONE in the metafile", ex.Message);
        }

        [Fact]
        public void SuppressedEditsAreNoLongerReported()
        {
            EditsEngine engine = Open();
            // Success is an empty string. Suppressing field 400 in ES001 hides both N0003 and
            // N0005, leaving only Sex, while ES002 still reports Primary Site.
            Assert.Equal("", engine.SuppressEditsByFieldNumber(400, "ES001", "SAMPLE18"));
            Assert.Equal(new[] { "Sex (SAMPLE)" }, Names(engine.RunEditset("ES001", "SAMPLE18", Blanks, 0)));
            Assert.Equal(new[] { "Sex (SAMPLE)", "Primary Site (SAMPLE)" }, Names(engine.RunEditset("ES002", "SAMPLE18", Blanks, 0)));

            // Suppress 0 re-enables N0003 and 1 hides N0001; N0005 stays suppressed, so only
            // Primary Site is reported.
            engine.SetEditOptions("ES001", "N0003", 0, 0, 0);
            engine.SetEditOptions("ES001", "N0001", 1, 0, 0);
            Assert.Equal(new[] { "Primary Site (SAMPLE)" }, Names(engine.RunEditset("ES001", "SAMPLE18", Blanks, 0)));
        }

        [Fact]
        public void EditOptionsFailOnAnUnknownEditOrEditSet()
        {
            EditsEngine engine = Open();
            // SetEditOptions throws when the edit does not belong to the edit set; N0005 is
            // multi-field and not in ES002.
            Exception ex = Assert.Throws<Exception>(() => engine.SetEditOptions("ES002", "N0005", 1, 0, 0));
            Assert.Equal("No edit N0005 in edit set ES002", ex.Message);
            // SuppressEditsByFieldNumber returns its failure as a string instead of throwing,
            // naming N0003, the first edit of field 400.
            Assert.Equal("No edit N0003 in edit set ES999", engine.SuppressEditsByFieldNumber(400, "ES999", "SAMPLE18"));
        }
    }
}
