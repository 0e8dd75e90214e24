/*
 * Converts NAACCR XML back to fixed-width flat records by streaming through the file with one
 * XmlReader. The constructor opens the reader and reads the root element's record type and
 * root-level items. The caller then calls NextPatient, and for each patient calls NextTumor
 * repeatedly, calling Convert after each tumor to get one flat line. All these calls share the
 * reader's position, so each one picks up where the previous one stopped. Item values are stored
 * on the dictionary's own NAACCRItem objects, and each unknown naaccrId is collected once into the
 * conversion log.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace XMLExchangePlus
{
    public class XmlToFlatConverter : IDisposable
    {
        public Dictionary<string, NAACCRItem> _dictionaryItems = new Dictionary<string, NAACCRItem>();
        private List<string> m_lstMissingDictionaryItems = new List<string>();
        XmlReader reader;
        StreamReader stream;

        public XmlToFlatConverter(NAACCRDictionary dictionary, string XmlFile)
        {
            try
            {
                _dictionaryItems = dictionary._dictionaryItems;
                // The version comes from the loaded dictionary, not from the XML file, and Convert
                // writes it into the version field.
                this.NaaccrVersion = dictionary.NAACCRVersion;
                XmlReaderSettings settings = new XmlReaderSettings();
                settings.Async = true;
                stream = new StreamReader(XmlFile);
                reader = XmlReader.Create(stream, settings);
                reader.MoveToElement();
                ProcessRootNode();
            }
            catch (Exception ex)
            {
                // Releases the file if reading the root fails, since the caller never gets an
                // object to dispose.
                reader?.Dispose();
                stream?.Dispose();
                throw new Exception("Exception thrown in constructor - XmlToFlatConverter.XmlToFlatConverter: " + ex.Message);
            }
        }

        public List<string> GetConversionLog()
        {
            return m_lstMissingDictionaryItems;
        }

        /// <summary>
        /// Counts Tumor start tags with a separate reader on the given path, independent of this
        /// instance's position; two patients with three tumors in all give 3.
        /// </summary>
        public int GetRecordsCount(string xmlFile)
        {
            int count = 0;
            XmlReaderSettings settings = new XmlReaderSettings();
            try
            {
                settings.Async = true;
                using (StreamReader stream = new StreamReader(xmlFile))
                {
                    using (XmlReader reader = XmlReader.Create(stream, settings))
                    {
                        while (reader.Read())
                        {
                            if (reader.Name == "Tumor" && reader.NodeType == XmlNodeType.Element)
                            {
                                count = count + 1;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown in XmlToFlatConverter.GetRecordsCount: " + ex.Message);
            }

            return count;
        }

        /// <summary>
        /// ProcessRootNode, ProcessPatientNode and ProcessTumorNode each replace their list with a
        /// new one. Their items are the dictionary's own objects, so each entry shows the value
        /// last read for its id. PatientDataElements stays in place across all tumors of one
        /// patient.
        /// </summary>
        public List<NAACCRItem> PatientDataElements = new List<NAACCRItem>();
        public List<NAACCRItem> TumorDataElements = new List<NAACCRItem>();
        public List<NAACCRItem> DocumentDataElements = new List<NAACCRItem>();
        /// <summary>
        /// Taken from the root's recordType attribute; it selects the record length and fills the
        /// recordType field in Convert.
        /// </summary>
        private string RecordType="";
        private string NaaccrVersion="";
        public bool NextPatient()
        {
            bool ret = false;
            try
            {
                // Advances until the reader sits on a Patient start tag or reaches the end; after
                // the constructor, or after a NextTumor that returned false, it is usually already
                // there and no Read happens.
                while (!reader.IsStartElement() || (reader.Name != "Patient"))
                {
                    reader.Read();
                    if (reader.EOF)
                    {
                        ret = false;
                        break;
                    }
                }
                if (reader.EOF)
                {
                        ret = false;
                }
                else
                {
                    // Leaves the reader on the first Tumor start tag, or on the Patient end tag
                    // when the patient has no tumor.
                    ProcessPatientNode();
                    ret = true;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown in XmlToFlatConverter.NextRecord: " + ex.Message);
            }

            return ret;
        }

        public bool NextTumor()
        {
            bool ret = false;
            try
            {

                // Moves forward only while the reader is not on a start tag, so it stops at the
                // next start tag of any name.
                while (!reader.IsStartElement() && (reader.Name != "Tumor" || reader.Name != "Patient"))
                {
                    reader.Read();
                    if (reader.EOF)
                    {
                        ret = false;
                        break;
                    }
                }
                if (reader.EOF)
                {
                    ret = false;
                }

                // Only a Tumor start tag counts. After a patient's last tumor, the loop skips both
                // end tags and stops on the next Patient, returning false and leaving the reader
                // there for NextPatient.
                if (reader.Name == "Tumor")
                {
                    ret = true;
                    ProcessTumorNode();
                }

                return ret;
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown in XmlToFlatConverter.NextTumor: " + ex.Message);
            }
        }

        private void ProcessRootNode()
        {
            try
            {
                this.DocumentDataElements = new List<NAACCRItem>();
                // Skips anything before the root, then takes recordType from the root's
                // attributes.
                reader.ReadToFollowing("NaaccrData");
                RecordType = reader.GetAttribute("recordType");
                // Collects root-level Items until the first node named Patient; with no patients
                // it reads to the end of the file.
                while (reader.Read() && reader.Name != "Patient")
                {
                    if (reader.Name == "Item" && reader.NodeType == XmlNodeType.Element)
                    {
                        // Moving to the attribute and then calling Read lands on the Item's text
                        // node, whose Value is the item's value.
                        reader.MoveToAttribute("naaccrId");
                        string ItemId = reader.Value;
                        reader.Read();
                        string ItemValue = reader.Value;
                        if (_dictionaryItems.ContainsKey(ItemId))
                        {
                            NAACCRItem item = _dictionaryItems[ItemId];
                            item.value = ItemValue;
                            DocumentDataElements.Add(item);
                        }
                        else if (!m_lstMissingDictionaryItems.Contains(ItemId))
                        {
                            m_lstMissingDictionaryItems.Add(ItemId);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown in XmlToFlatConverter.ProcessDocumentNode: " + ex.Message);
            }
        }
        public void ProcessPatientNode()
        {
            PatientDataElements = new List<NAACCRItem>();
            // Stops on any node named Tumor or Patient, start or end tag, so only items before the
            // first Tumor are collected.
            while (reader.Read() && (reader.Name != "Tumor" && reader.Name != "Patient"))
            {
                if (reader.NodeType == XmlNodeType.Element)
                {
                    if (reader.Name == "Item")
                    {
                        reader.MoveToAttribute("naaccrId");
                        string ItemId = reader.Value;
                        reader.Read();
                        string ItemValue = reader.Value;
                        if (_dictionaryItems.ContainsKey(ItemId))
                        {
                            NAACCRItem item = _dictionaryItems[ItemId];
                            item.value = ItemValue;
                            PatientDataElements.Add(item);
                        }
                        else if (!m_lstMissingDictionaryItems.Contains(ItemId))
                        {
                            m_lstMissingDictionaryItems.Add(ItemId);
                        }
                    }
                }
            }
        }
        private void ProcessTumorNode()
        {
            TumorDataElements = new List<NAACCRItem>();
            // Stops at the Tumor end tag, or at a Patient tag, either of which ends this tumor's
            // items.
            while (reader.Read() && (reader.Name != "Patient" && reader.Name != "Tumor"))
            {
                if (reader.NodeType == XmlNodeType.Element)
                {
                    if (reader.Name == "Item")
                    {
                        reader.MoveToAttribute("naaccrId");
                        string ItemId = reader.Value;
                        reader.Read();
                        string ItemValue = reader.Value;
                        if (_dictionaryItems.ContainsKey(ItemId))
                        {
                            NAACCRItem item = _dictionaryItems[ItemId];
                            item.value = ItemValue;
                            TumorDataElements.Add(item);
                        }
                        else if (!m_lstMissingDictionaryItems.Contains(ItemId))
                        {
                            m_lstMissingDictionaryItems.Add(ItemId);
                        }
                    }
                }
            }
        }

        
        /// <summary>
        /// Builds one flat record from the current document, patient and tumor lists. A positive
        /// RecordLength sets the blank record size directly; otherwise the size is chosen from the
        /// version prefix and the record type.
        /// </summary>
        public string Convert(int RecordLength=0)
        {
            StringBuilder sb = new StringBuilder();
            int ColumnStart = 0;
            int FieldLength = 0;
            try
            {
                //Get the length of the record based on the record type
                if (RecordLength > 0)
                {
                    sb = new StringBuilder(new string(' ', RecordLength));
                }
                else
                {
                    if (NaaccrVersion.StartsWith("18"))
                    {
                        if (RecordType == "A")
                        {
                            sb = new StringBuilder(new string(' ', (int)NAACCRDictionary.RecordSize18.A));
                        }
                        else if (RecordType == "C")
                        {
                            sb = new StringBuilder(new string(' ', (int)NAACCRDictionary.RecordSize18.C));
                        }
                        else if (RecordType == "I")
                        {
                            sb = new StringBuilder(new string(' ', (int)NAACCRDictionary.RecordSize18.I));
                        }
                    }
                    else if (NaaccrVersion.StartsWith("16"))
                    {
                        if (RecordType == "A")
                        {
                            sb = new StringBuilder(new string(' ', (int)NAACCRDictionary.RecordSize16.A));
                        }
                        else if (RecordType == "C")
                        {
                            sb = new StringBuilder(new string(' ', (int)NAACCRDictionary.RecordSize16.C));
                        }
                        else if (RecordType == "I")
                        {
                            sb = new StringBuilder(new string(' ', (int)NAACCRDictionary.RecordSize16.I));
                        }
                    }
                    else
                    {
                        throw new Exception("Unknown NAACCR Version: " + NaaccrVersion);
                    }
                }
                //fill the document elements
                foreach (NAACCRItem itemDocument in DocumentDataElements)
                {
                    string data = itemDocument.value;
                    // Removing and then inserting exactly Length characters keeps the record size
                    // fixed. Example: ColumnStart 5, Length 3 and value "AB" replace indexes 4 to
                    // 6 with "AB ", while "ABCDE" is cut to "ABC".
                    sb.Remove(itemDocument.ColumnStart - 1, itemDocument.Length);
                    if (data.Length > itemDocument.Length)
                    {
                        data = data.Substring(0, itemDocument.Length);
                    }
                    sb.Insert(itemDocument.ColumnStart - 1, data.PadRight(itemDocument.Length, ' '));
                }

                //fill the patient element
                foreach (NAACCRItem itemPatient in PatientDataElements)
                {
                    string data = itemPatient.value;
                    sb.Remove(itemPatient.ColumnStart - 1, itemPatient.Length);
                    if (data.Length > itemPatient.Length)
                    {
                        data = data.Substring(0, itemPatient.Length);
                    }
                    sb.Insert(itemPatient.ColumnStart - 1, data.PadRight(itemPatient.Length, ' '));
                }



                //fill the tumor elements
                foreach (NAACCRItem itemTumor in TumorDataElements)
                {
                    string data = itemTumor.value;
                    sb.Remove(itemTumor.ColumnStart - 1, itemTumor.Length);
                    if (data.Length > itemTumor.Length)
                    {
                        data = data.Substring(0, itemTumor.Length);
                    }
                    sb.Insert(itemTumor.ColumnStart - 1, data.PadRight(itemTumor.Length, ' '));
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown in XmlToFlatConverter.Convert: " + ex.Message);
            }

            //fill the record type
            ColumnStart = this._dictionaryItems["recordType"].ColumnStart;
            FieldLength = this._dictionaryItems["recordType"].Length;
            sb.Remove(ColumnStart - 1, FieldLength);
            // The value is inserted unpadded, so the record keeps its size only when RecordType's
            // length equals FieldLength.
            sb.Insert(ColumnStart - 1, RecordType);

            //fill the version
            ColumnStart = this._dictionaryItems["naaccrRecordVersion"].ColumnStart;
            FieldLength = this._dictionaryItems["naaccrRecordVersion"].Length;
            sb.Remove(ColumnStart - 1, FieldLength);
            // Writes the dictionary's version string, likewise neither padded nor cut to
            // FieldLength.
            sb.Insert(ColumnStart - 1, NaaccrVersion);
            return sb.ToString();
        }

        public void Dispose()
        {
            // Disposes the stream before the reader that wraps it.
            stream.Dispose();
            reader.Dispose();
        }
    }
}
