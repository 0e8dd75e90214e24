/*
 * Turns a fixed-width flat file into NAACCR XML. The constructor shares the dictionary's item map
 * and reads the whole flat file once: it takes the record type, version and registry id from the
 * first line and counts the lines. Callers then call StartDocument, which opens the writer and
 * writes the root element with those three values. Next they call Convert once per flat line, and
 * then CloseDocument to end the root element and close the file. All three methods share the one
 * xmlWriter field.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using System.Linq;

namespace XMLExchangePlus
{
    public class FlatToXmlConverter
    {
        /// <summary>
        /// Refers to the same dictionary object as the NAACCRDictionary passed in, not a copy, so a
        /// later LoadDictionary on that object changes what this converter sees.
        /// </summary>
        public Dictionary<string, NAACCRItem> _dictionaryItems = new Dictionary<string, NAACCRItem>();
        private List<string> m_lstMissingDictionaryItems = new List<string>();

        /// <summary>
        /// Created by StartDocument; calling Convert or CloseDocument before StartDocument
        /// dereferences null, and the failure is rethrown wrapped.
        /// </summary>
        XmlWriter xmlWriter;
        public int TotalRecords { get; set; }
        public string NAACCRVersion { get; set; }
        public string RecordType { get; set; }
        public string RegistryId { get; set; }

        public FlatToXmlConverter(NAACCRDictionary dictionary, string FlatFile)
        {
            _dictionaryItems = dictionary._dictionaryItems;
            GetNAACCRFileProperties(FlatFile);
        }

        public List<string> GetConversionLog()
        {
            return m_lstMissingDictionaryItems;
        }

        public void StartDocument(string XmlDocumentPath)
        {
            try
            {
                XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
                xmlWriterSettings.OmitXmlDeclaration = false;
                xmlWriterSettings.Indent = true;
                xmlWriterSettings.NewLineOnAttributes = false;

                xmlWriter = XmlWriter.Create(XmlDocumentPath, xmlWriterSettings);
                xmlWriter.WriteStartDocument();
                // Root element in the NAACCR namespace; it stays open across every Convert call
                // until CloseDocument writes its end tag.
                xmlWriter.WriteStartElement("NaaccrData", "http://naaccr.org/naaccrxml");
                xmlWriter.WriteAttributeString("baseDictionaryUri", "http://naaccr.org/naaccrxml/naaccr-dictionary-180.xml");
                xmlWriter.WriteAttributeString("userDictionaryUri", "naaccr-prep-dictionary-180.xml");
                xmlWriter.WriteAttributeString("recordType", this.RecordType);
                xmlWriter.WriteAttributeString("timeGenerated", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss.fffK"));
                xmlWriter.WriteAttributeString("specificationVersion", "1.4");
                // This xmlns value must match the namespace given to the root element above, or
                // the writer rejects it as a conflicting redefinition of the default prefix.
                xmlWriter.WriteAttributeString("xmlns", null, "http://naaccr.org/naaccrxml");


                // Root-level items come only from the first flat line, with trailing spaces
                // trimmed; an empty flat file leaves these properties null, so TrimEnd throws and
                // the catch closes the writer.
                xmlWriter.WriteStartElement("Item");
                xmlWriter.WriteAttributeString("naaccrId", "recordType");
                xmlWriter.WriteString(this.RecordType.TrimEnd());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Item");
                xmlWriter.WriteAttributeString("naaccrId", "naaccrRecordVersion");
                xmlWriter.WriteString(this.NAACCRVersion.TrimEnd());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Item");
                xmlWriter.WriteAttributeString("naaccrId", "registryId");
                xmlWriter.WriteString(this.RegistryId.TrimEnd());
                xmlWriter.WriteEndElement();
            }
            catch (Exception ex)
            {
                xmlWriter?.Close();
                throw new Exception("Exception thrown from FlatToXmlConverter.StartDocument: " + ex.Message);
            }
        }

        public void CloseDocument()
        {
            try
            {
                // Ends the NaaccrData root, so it must come after the last Convert; Close then
                // flushes and releases the file.
                xmlWriter.WriteEndElement();
                xmlWriter.Close();
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown from FlatToXmlConverter.CloseDocument: " + ex.Message);
            }
        }

        /// <summary>
        /// Writes one flat line as a Patient element holding a single nested Tumor; items whose
        /// parent is neither Patient nor Tumor are not written here.
        /// </summary>
        public void Convert(string buffer)
        {
            try
            {
                xmlWriter.WriteStartElement("Patient");
                foreach (KeyValuePair<string, NAACCRItem> item in _dictionaryItems.Where(x => x.Value.ParentElement == "Patient"))
                {
                    // Skips any item that runs past the end of a short line. Example: ColumnStart
                    // 17 and Length 3 end at column 19, so an 18-character buffer skips it, while
                    // a 19-character one yields Substring(16, 3).
                    if (item.Value.ColumnStart + item.Value.Length -1  <= buffer.Length)
                    {
                        xmlWriter.WriteStartElement("Item");
                        xmlWriter.WriteAttributeString("naaccrId", item.Value.NaaccrId);
                        // ColumnStart is 1-based, hence the minus one; an all-blank field trims to
                        // an empty Item.
                        xmlWriter.WriteString(buffer.Substring(item.Value.ColumnStart - 1, item.Value.Length).TrimEnd());
                        xmlWriter.WriteEndElement();
                    }
                }
                // Tumor opens inside the still-open Patient, so the first end call below closes
                // Tumor and the second closes Patient.
                xmlWriter.WriteStartElement("Tumor");
                foreach (KeyValuePair<string, NAACCRItem> item in _dictionaryItems.Where(x => x.Value.ParentElement == "Tumor"))
                {
                    if (item.Value.ColumnStart + item.Value.Length - 1 <= buffer.Length)
                    {
                        xmlWriter.WriteStartElement("Item");
                        xmlWriter.WriteAttributeString("naaccrId", item.Value.NaaccrId);
                        xmlWriter.WriteString(buffer.Substring(item.Value.ColumnStart - 1, item.Value.Length).TrimEnd());
                        xmlWriter.WriteEndElement();
                    }
                }
                
                xmlWriter.WriteEndElement();     //end tumor
                xmlWriter.WriteEndElement();     //end patient
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown from FlatToXmlConverter.Convert :" + ex.Message);
            }
        }

        private void GetNAACCRFileProperties(string fileName)
        {
            int rcds = 0;
            string line = "";

            try
            {
                using (TextReader tr = new StreamReader(fileName))
                {
                    while (true)
                    {
                        line = tr.ReadLine();
                        if (line == null)
                            break;
                        if (rcds == 0)
                        {
                            // Zero-based offsets cover column 1, columns 17 to 19 and columns 30
                            // to 39; a first line shorter than 39 characters makes Substring
                            // throw, and an empty file leaves all three null with TotalRecords 0.
                            this.RecordType = line.Substring(0, 1);
                            this.NAACCRVersion = line.Substring(16, 3);
                            this.RegistryId = line.Substring(29, 10);
                        }

                        rcds++;
                    }
                }
                TotalRecords = rcds;
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown from FlatToXmlConverter.GetNAACCRFileProperties: " + ex.Message);
            }
        }
    }
}
