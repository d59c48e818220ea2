/*
 * Wraps an Excel workbook from NetOffice. It can close the workbook without saving, save it in the
 * legacy .xls format or in its current format, count its worksheets, and hand them out as
 * ExcelWorksheet wrappers. Close sets the wrapped reference to null, after which CheckDocument
 * fails: Close and Dispose then return quietly, while the count and the sheet list throw
 * ComInteropException. Dispose calls Close once. COM errors are rethrown as ComInteropException
 * with the original as the inner exception.
 */
using GallaTor.Extensions;
using System;
using System.Collections.ObjectModel;
using System.Runtime.InteropServices;

namespace GallaTor.Office.Interop
{
    public sealed class ExcelWorkbook : IDisposable
    {
        #region CTOR & local fields

        private NetOffice.ExcelApi.Workbook _excelWorkbook = null;

        internal ExcelWorkbook(NetOffice.ExcelApi.Workbook excelWorkbook)
        {
            _excelWorkbook = excelWorkbook ?? throw new ArgumentNullException("excelWorkbook");
        }

        #endregion

        #region Public Methods

        public void Close()
        {
            if (!CheckDocument())
                return;

            try
            {
                // Passing false closes without saving. The reference is cleared only after the
                // close succeeds, so a failing close keeps it and a later Close retries.
                _excelWorkbook.Close(false);
                _excelWorkbook = null;
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_Close_ComInteropException, comExc);
            }
        }

        private bool CheckDocument()
        {
            return _excelWorkbook != null;
        }

        /// <summary>
        /// Needs an open workbook: there is no guard, so a call after Close throws
        /// NullReferenceException instead of ComInteropException. xlExcel8 writes the Excel 97-2003
        /// .xls format.
        /// </summary>
        public void SaveAs(string fileName)
        {
            try
            {
                _excelWorkbook.SaveAs(fileName, NetOffice.ExcelApi.Enums.XlFileFormat.xlExcel8);
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_SaveAs_ComInteropException.ToFormatInvariant(fileName), comExc);
            }
        }

        public void SaveAsCurrent(string fileName)
        {
            try
            {
                // With no format argument, Excel keeps the workbook's current file format.
                _excelWorkbook.SaveAs(fileName);
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_SaveAs_ComInteropException.ToFormatInvariant(fileName), comExc);
            }
        }

        public int DonneNombreFeuilles()
        {
            if (!CheckDocument())
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_AccessFailed);

            try
            {
                return _excelWorkbook.Worksheets.Count;
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_DonneNombreFeuilles_ComInteropException, comExc);
            }
        }

        /// <summary>
        /// Each read builds a new collection of new wrappers, so two reads give different objects
        /// for the same sheets.
        /// </summary>
        public Collection<ExcelWorksheet> Feuilles { get { return GetFeuilles(); } }

        private Collection<ExcelWorksheet> GetFeuilles()
        {
            if (!CheckDocument())
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_AccessFailed);

            try
            {
                Collection<ExcelWorksheet> oList = new Collection<ExcelWorksheet>();

                // Worksheets holds only worksheets, so chart sheets are not listed.
                foreach (NetOffice.ExcelApi.Worksheet feuille in _excelWorkbook.Worksheets)
                {
                    oList.Add(new ExcelWorksheet(feuille));
                }

                return oList;
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorkbook_GetFeuilles_ComInteropException, comExc);
            }
        }
        #endregion

        #region IDisposable Support
        private bool _disposedValue = false;

        private void Dispose(bool disposing)
        {
            // If Close throws, the flag below is not reached, so a later Dispose tries again.
            if (!_disposedValue)
            {
                Close();
            }

            _disposedValue = true;
        }

        public void Dispose()
        {
            Dispose(true);

            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
