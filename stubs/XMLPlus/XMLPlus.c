/*
 * Stand-in for the native XML engine that CSharpXMLInterface.APIWrapper loads (libXMLPlus.so), on libxml2.
 * It reads a NAACCR dictionary, writes and reads NAACCR XML files, and returns the ALL_ERRORCODES
 * numbers of 001_CSharpXMLInterface/src/globalDefines.cs.
 */
#include <libxml/parser.h>
#include <libxml/tree.h>
#include <libxml/xmlwriter.h>
#include <stdlib.h>
#include <string.h>

enum {
    SUCCESS = 0,
    XML_API_FAILED_TO_INITIALIZE = 48000,
    XML_API_NULL_xmlID = 48001,
    XML_MOD_XML_CREATE_FAILED = 48010,
    XML_MOD_XML_OPEN_FAILED = 48011,
    XML_MOD_XML_WRITE_KEY_VALUE_PAIR_FAILED = 48013,
    ERROR_CALLBACK_FUNCTION_NOT_SET = 48014,
    XML_MOD_XML_READ_FAILED = 48015,
    ERROR_TUMOR_ORDINAL_OUT_OF_RANGE = 48016,
    XML_MOD_XML_DATA_NOT_FOUND = 48020,
    XML_MOD_XML_FILE_CLOSE_FAILED = 48025,
    XML_MOD_XML_GET_TUMOR_COUNT_FAILED = 48036
};

#define NAACCR_NS "http://naaccr.org/naaccrxml"

typedef void (*GetDataCb)(void *owner, int patient_ordinal, int tumor_ordinal, const char *naaccr_id,
    int naaccr_num, const char *value);

typedef struct {
    int open;
    int item_count;
    char **ids;
    int *nums;
    xmlTextWriterPtr writer;
    xmlDocPtr doc;
    xmlNodePtr patient, tumor;
    int patient_ordinal, tumor_ordinal;
    GetDataCb callback;
    void *owner;
} Engine;

static Engine *engines;
static int engine_count;

/* Handles count from 1. */
static Engine *engine(int id)
{
    return id >= 1 && id <= engine_count && engines[id - 1].open ? &engines[id - 1] : NULL;
}

static int is_element(xmlNodePtr node, const char *name)
{
    return node && node->type == XML_ELEMENT_NODE && xmlStrcmp(node->name, BAD_CAST name) == 0;
}

/* The next sibling element of that name, starting at node. */
static xmlNodePtr find(xmlNodePtr node, const char *name)
{
    while (node && !is_element(node, name)) node = node->next;
    return node;
}

static int read_dictionary(Engine *e, const char *path)
{
    xmlDocPtr doc = xmlReadFile(path, NULL, XML_PARSE_NONET);
    xmlNodePtr root = doc ? xmlDocGetRootElement(doc) : NULL;
    if (!root) {
        xmlFreeDoc(doc);
        return 0;
    }
    for (xmlNodePtr defs = find(root->children, "ItemDefs"); defs; defs = find(defs->next, "ItemDefs")) {
        for (xmlNodePtr def = find(defs->children, "ItemDef"); def; def = find(def->next, "ItemDef")) {
            xmlChar *id = xmlGetProp(def, BAD_CAST "naaccrId"), *num = xmlGetProp(def, BAD_CAST "naaccrNum");
            e->ids = realloc(e->ids, (e->item_count + 1) * sizeof *e->ids);
            e->nums = realloc(e->nums, (e->item_count + 1) * sizeof *e->nums);
            e->ids[e->item_count] = strdup(id ? (char *)id : "");
            e->nums[e->item_count++] = num ? atoi((char *)num) : 0;
            xmlFree(id);
            xmlFree(num);
        }
    }
    xmlFreeDoc(doc);
    return 1;
}

int XMLPlus_Exit(int id);

int XMLPlus_Initialize(int *id, const char *dictionary, const char *user_dictionary)
{
    Engine e = { 1 };
    engines = realloc(engines, (engine_count + 1) * sizeof *engines);
    engines[engine_count++] = e;
    *id = engine_count;
    if (!read_dictionary(&engines[*id - 1], dictionary)
        || (user_dictionary && !read_dictionary(&engines[*id - 1], user_dictionary))) {
        XMLPlus_Exit(*id);
        *id = 0;
        return XML_API_FAILED_TO_INITIALIZE;
    }
    return SUCCESS;
}

/* Writing */

int XMLPlus_CreateXmlFile(int id, const char *path, const char *version, const char *record_type,
    const char *user_dictionary_uri)
{
    Engine *e = engine(id);
    if (!e) return XML_API_NULL_xmlID;
    e->writer = xmlNewTextWriterFilename(path, 0);
    if (!e->writer) return XML_MOD_XML_CREATE_FAILED;
    xmlTextWriterSetIndent(e->writer, 1);
    xmlTextWriterStartDocument(e->writer, NULL, "UTF-8", NULL);
    xmlTextWriterStartElement(e->writer, BAD_CAST "NaaccrData");
    xmlTextWriterWriteAttribute(e->writer, BAD_CAST "xmlns", BAD_CAST NAACCR_NS);
    xmlTextWriterWriteFormatAttribute(e->writer, BAD_CAST "baseDictionaryUri", NAACCR_NS "/naaccr-dictionary-%s.xml", version);
    if (user_dictionary_uri) xmlTextWriterWriteAttribute(e->writer, BAD_CAST "userDictionaryUri", BAD_CAST user_dictionary_uri);
    xmlTextWriterWriteAttribute(e->writer, BAD_CAST "recordType", BAD_CAST record_type);
    xmlTextWriterWriteAttribute(e->writer, BAD_CAST "specificationVersion", BAD_CAST "1.4");
    return SUCCESS;
}

/* Writes an Item at the level that is open; a blank value is left out. */
int XMLPlus_WriteKeyValuePair(int id, const char *naaccr_id, const char *value, int trim)
{
    Engine *e = engine(id);
    size_t length = strlen(value);
    if (!e || !e->writer) return XML_MOD_XML_WRITE_KEY_VALUE_PAIR_FAILED;
    if (strspn(value, " ") == length) return SUCCESS;
    while (trim && value[length - 1] == ' ') length--;
    if (xmlTextWriterStartElement(e->writer, BAD_CAST "Item") < 0
        || xmlTextWriterWriteAttribute(e->writer, BAD_CAST "naaccrId", BAD_CAST naaccr_id) < 0
        || xmlTextWriterWriteFormatString(e->writer, "%.*s", (int)length, value) < 0
        || xmlTextWriterEndElement(e->writer) < 0)
        return XML_MOD_XML_WRITE_KEY_VALUE_PAIR_FAILED;
    return SUCCESS;
}

static int start(int id, const char *name)
{
    Engine *e = engine(id);
    if (!e || !e->writer || xmlTextWriterStartElement(e->writer, BAD_CAST name) < 0) return XML_MOD_XML_CREATE_FAILED;
    return SUCCESS;
}

static int end(int id)
{
    Engine *e = engine(id);
    if (!e || !e->writer || xmlTextWriterEndElement(e->writer) < 0) return XML_MOD_XML_CREATE_FAILED;
    return SUCCESS;
}

int XMLPlus_StartPatient(int id) { return start(id, "Patient"); }
int XMLPlus_EndPatient(int id) { return end(id); }
int XMLPlus_StartTumor(int id) { return start(id, "Tumor"); }
int XMLPlus_EndTumor(int id) { return end(id); }

int XMLPlus_CloseXmlFile(int id)
{
    Engine *e = engine(id);
    int ended;
    if (!e || !e->writer) return XML_MOD_XML_FILE_CLOSE_FAILED;
    ended = xmlTextWriterEndDocument(e->writer);
    xmlFreeTextWriter(e->writer);
    e->writer = NULL;
    return ended < 0 ? XML_MOD_XML_FILE_CLOSE_FAILED : SUCCESS;
}

/* Reading */

int XMLPlus_OpenXmlDataFile(int id, const char *path, void *owner, GetDataCb callback, void *reserved)
{
    Engine *e = engine(id);
    if (!e) return XML_API_NULL_xmlID;
    if (!callback) return ERROR_CALLBACK_FUNCTION_NOT_SET;
    e->doc = xmlReadFile(path, NULL, XML_PARSE_NONET | XML_PARSE_NOBLANKS);
    if (!e->doc || !is_element(xmlDocGetRootElement(e->doc), "NaaccrData")) {
        xmlFreeDoc(e->doc);
        e->doc = NULL;
        return XML_MOD_XML_OPEN_FAILED;
    }
    e->callback = callback;
    e->owner = owner;
    e->patient = e->tumor = NULL;
    e->patient_ordinal = e->tumor_ordinal = 0;
    return SUCCESS;
}

/* Moves to the next Patient; *none_left is 0 when there is one, else 1. */
int XMLPlus_ReadNextPatient(int id, int *none_left)
{
    Engine *e = engine(id);
    if (!e || !e->doc) return XML_MOD_XML_READ_FAILED;
    e->patient = find(e->patient ? e->patient->next : xmlDocGetRootElement(e->doc)->children, "Patient");
    e->tumor = NULL;
    e->tumor_ordinal = 0;
    *none_left = e->patient ? 0 : 1;
    if (e->patient) e->patient_ordinal++;
    return SUCCESS;
}

int XMLPlus_GetPatientTumorsCount(int id, int *count)
{
    Engine *e = engine(id);
    *count = 0;
    if (!e || !e->patient) return XML_MOD_XML_GET_TUMOR_COUNT_FAILED;
    for (xmlNodePtr t = find(e->patient->children, "Tumor"); t; t = find(t->next, "Tumor")) (*count)++;
    return SUCCESS;
}

/* Selects the patient's n-th tumor, counted from 1. */
int XMLPlus_ReadTumor(int id, int n)
{
    Engine *e = engine(id);
    if (!e || !e->patient) return XML_MOD_XML_READ_FAILED;
    e->tumor = find(e->patient->children, "Tumor");
    for (int i = 1; i < n && e->tumor; i++) e->tumor = find(e->tumor->next, "Tumor");
    e->tumor_ordinal = n;
    if (n < 1 || !e->tumor) {
        e->tumor = NULL;
        return ERROR_TUMOR_ORDINAL_OUT_OF_RANGE;
    }
    return SUCCESS;
}

static xmlNodePtr find_item(xmlNodePtr parent, const char *naaccr_id)
{
    for (xmlNodePtr item = parent ? find(parent->children, "Item") : NULL; item; item = find(item->next, "Item")) {
        xmlChar *id = xmlGetProp(item, BAD_CAST "naaccrId");
        int match = id && strcmp((char *)id, naaccr_id) == 0;
        xmlFree(id);
        if (match) return item;
    }
    return NULL;
}

/* Calls back the item of that number in the tumor, else in its patient, else in NaaccrData. */
int XMLPlus_GetItemDataByNaaccrNum(int id, int naaccr_num)
{
    Engine *e = engine(id);
    xmlNodePtr item = NULL;
    if (!e || !e->doc) return XML_MOD_XML_READ_FAILED;
    for (int i = 0; i < e->item_count && !item; i++) {
        if (e->nums[i] != naaccr_num) continue;
        item = find_item(e->tumor, e->ids[i]);
        if (!item) item = find_item(e->patient, e->ids[i]);
        if (!item) item = find_item(xmlDocGetRootElement(e->doc), e->ids[i]);
        if (item) {
            xmlChar *value = xmlNodeGetContent(item);
            e->callback(e->owner, e->patient_ordinal, e->tumor_ordinal, e->ids[i], naaccr_num, (char *)value);
            xmlFree(value);
        }
    }
    return item ? SUCCESS : XML_MOD_XML_DATA_NOT_FOUND;
}

int XMLPlus_CloseXmlDataFile(int id)
{
    Engine *e = engine(id);
    if (!e || !e->doc) return XML_MOD_XML_FILE_CLOSE_FAILED;
    xmlFreeDoc(e->doc);
    e->doc = NULL;
    e->patient = e->tumor = NULL;
    return SUCCESS;
}

int XMLPlus_Exit(int id)
{
    Engine *e = engine(id);
    if (!e) return XML_API_NULL_xmlID;
    if (e->writer) XMLPlus_CloseXmlFile(id);
    if (e->doc) XMLPlus_CloseXmlDataFile(id);
    for (int i = 0; i < e->item_count; i++) free(e->ids[i]);
    free(e->ids);
    free(e->nums);
    memset(e, 0, sizeof *e);
    return SUCCESS;
}
