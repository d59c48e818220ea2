using System.Data;
using System.IO;
using System.Xml;
using GallaTor.Common;

namespace GallaTor.Data.Common
{
    /// <summary>
    /// Wraps a single XML file. Every read and write goes to the path given at construction, and
    /// nothing is cached between calls.
    /// </summary>
    public class XmlWorker
    {
        /// <summary>Constructor
        /// <param name="sXmlFile">Full name of the XML file used.</param>
        /// </summary>
        public XmlWorker(string sXmlFile)
        {
            XmlFileName = sXmlFile;
        }

        /// <summary>
        /// Nom du fichier XML utilisé.
        /// </summary>
        public string XmlFileName { get; private set; }

        #region Data
        /// <summary>
        /// Permet de lire le fichier XML dans un dataset.
        /// </summary>
        public DataSet DataSet
        {
            get
            {
                // A missing file yields null, not an empty DataSet, so callers must test for null
                // before using the result.
                if (!File.Exists(XmlFileName)) return null;

                using (var dsDataSet = new DataSet())
                {
                    using (var readerXML = new StreamReader(XmlFileName))
                    using (var xmlReader = XmlReader.Create(readerXML, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
                    {
                        // The invariant culture makes inferred numbers and dates read the same way
                        // whatever the machine's regional settings.
                        dsDataSet.Locale = System.Globalization.CultureInfo.InvariantCulture;
                        // InferSchema builds tables and columns from the file content itself, so
                        // no separate schema file is needed.
                        dsDataSet.ReadXml(xmlReader, XmlReadMode.InferSchema);
                    }
                    return dsDataSet;
                }
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Method to check the connection to the XML database.
        /// </summary>
        /// <returns>
        /// The result of this test.
        /// </returns>
        public bool CheckConnection()
        {
            MessageLogger.Logger(LogMode.NewLineWithHour, CB_Data_Common.XmlWorker_CheckConnection_Titel, XmlFileName);

            // Here "connection" means only that the file exists. Its content is neither opened nor
            // validated.
            if (File.Exists(XmlFileName))
            {
                MessageLogger.Logger(LogMode.ResultLine, CB_Data_Common.XmlWorker_CheckConnection_Succeed);

                return true;
            }

            MessageLogger.Logger(LogMode.ResultLine, CB_Data_Common.XmlWorker_CheckConnection_Failed);

            return false;
        }

        /// <summary>
        /// Enregistrer des informations dans le fichier XML.
        /// </summary>
        /// <param name="dsData">
        /// Objet contenant les informations à enregistrer.
        /// </param>
        public void SaveDataSet(DataSet dsData)
        {
            // A null DataSet or one with no tables leaves the existing file untouched instead of
            // overwriting it.
            if (dsData == null || dsData.Tables.Count == 0) return;

            dsData.WriteXml(XmlFileName);
        }

        /// <summary>
        /// Save information on the defined XML file.
        /// </summary>
        /// <param name="dtData">
        /// Datatable to save.
        /// </param>
        public void SaveDataTable(DataTable dtData)
        {
            // A null table or one with no rows is not written, so an existing file keeps its
            // previous content.
            if (dtData == null || dtData.Rows.Count == 0) return;

            dtData.WriteXml(XmlFileName);
        }
        #endregion
    }
}
