/*
 * Loads NAACCR item definitions from a base XML dictionary and an optional local one into a map
 * keyed by naaccrId, and records the base file's naaccrVersion. Both converters take that map and
 * that version from this object. The record-size enums give XmlToFlatConverter.Convert the blank
 * record length for each version and record type.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace XMLExchangePlus
{
    public class NAACCRDictionary
    {
        /// <summary>
        /// Cleared only after the base file loads, so a base file that fails to load leaves the
        /// earlier contents in place; converters hold this same object by reference.
        /// </summary>
        public Dictionary<string, NAACCRItem> _dictionaryItems = new Dictionary<string, NAACCRItem>();

        public string NAACCRVersion { get; set; }
        
        /// <summary>
        /// Record lengths in characters, one per recordType letter, used when Convert gets no
        /// explicit length; RecordSize18 applies to versions starting with 18.
        /// </summary>
        public enum RecordSize16
        {
            A = 22824,
            C = 5564,
            I = 3339
        }

        public enum RecordSize18
        {
            A = 24194,
            C = 6154,
            I = 4048
        }

        public Dictionary<string, NAACCRItem> LoadDictionary(string BaseDictionaryPath, string LocalDictionaryPath = "")
        {
            XmlDocument doc = new XmlDocument();

            XmlNamespaceManager nsmgr = new XmlNamespaceManager(doc.NameTable);
            // XPath needs a prefix to match elements that are in a default namespace, so def is
            // bound to the NAACCR namespace.
            nsmgr.AddNamespace("def", "http://naaccr.org/naaccrxml");
            try
            {

                doc.Load(BaseDictionaryPath);
                _dictionaryItems.Clear();

                XmlNode docNode = doc.DocumentElement;
                if (docNode != null)
                {
                    this.NAACCRVersion = docNode.Attributes["naaccrVersion"].Value;
                }

                foreach (XmlNode xn in doc.DocumentElement.SelectNodes("def:ItemDefs/def:ItemDef", nsmgr))
                {
                    NAACCRItem item = new NAACCRItem();
                    // Each ItemDef needs all six attributes; a missing one makes .Value throw, and
                    // a non-numeric value makes int.Parse throw, both wrapped by the catch below.
                    item.ItemNumber = int.Parse(xn.Attributes["naaccrNum"].Value);
                    item.LongName = xn.Attributes["naaccrName"].Value;
                    item.NaaccrId = xn.Attributes["naaccrId"].Value;

                    item.Length = int.Parse(xn.Attributes["length"].Value);
                    item.ColumnStart = int.Parse(xn.Attributes["startColumn"].Value);
                    item.ParentElement = xn.Attributes["parentXmlElement"].Value;
                    if (!_dictionaryItems.ContainsKey(item.NaaccrId))
                    {
                        _dictionaryItems.Add(item.NaaccrId, item);
                    }
                    else
                    {
                        // Checking ContainsKey first gives this message instead of the generic Add
                        // exception.
                        throw new Exception("Duplicate NaaccrId = " + item.NaaccrId + " while loading base dictionary file: " + BaseDictionaryPath);
                    }

                }
                if (LocalDictionaryPath.Trim().Length > 0)
                {
                    doc.Load(LocalDictionaryPath);
                    foreach (XmlNode xn in doc.DocumentElement.SelectNodes("def:ItemDefs/def:ItemDef", nsmgr))
                    {
                        NAACCRItem item = new NAACCRItem();
                        item.ItemNumber = int.Parse(xn.Attributes["naaccrNum"].Value);
                        item.LongName = xn.Attributes["naaccrName"].Value;
                        item.NaaccrId = xn.Attributes["naaccrId"].Value;

                        item.Length = int.Parse(xn.Attributes["length"].Value);
                        item.ColumnStart = int.Parse(xn.Attributes["startColumn"].Value);
                        item.ParentElement = xn.Attributes["parentXmlElement"].Value;

                        // Local items share the base key space, so a local id already in the base
                        // aborts the load instead of overriding it, leaving the items added so far
                        // in the map.
                        if (!_dictionaryItems.ContainsKey(item.NaaccrId))
                        {
                            _dictionaryItems.Add(item.NaaccrId, item);
                        }
                        else
                        {
                            throw new Exception("Duplicate NaaccrId = " + item.NaaccrId + " while loading local dictionary file: " + LocalDictionaryPath);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Exception thrown in NAACCRDictionary.LoadDictionary: " + ex.Message);
            }

            return _dictionaryItems;
        }
    }
}
