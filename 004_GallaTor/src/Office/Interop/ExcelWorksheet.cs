/*
 * Wraps one Excel worksheet from NetOffice, exposing its name and turning cell coordinates or
 * address arguments into ExcelRange wrappers. Each GetRange overload checks the sheet and asks
 * Excel for the range. It then wraps a non-null result and rethrows COMException as
 * ComInteropException. When Excel returns null, the caller gets null. The one-argument object
 * overload forwards to the two-argument one with a null second cell.
 */
using GallaTor.Extensions;
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace GallaTor.Office.Interop
{
    public sealed class ExcelWorksheet : IDisposable
    {
        #region CTOR & local fields

        private readonly NetOffice.ExcelApi.Worksheet _excelWorksheet = null;

        internal ExcelWorksheet(NetOffice.ExcelApi.Worksheet excelSheet)
        {
            _excelWorksheet = excelSheet ?? throw new ArgumentNullException("excelSheet");
        }

        private bool CheckDocument()
        {
            if (_excelWorksheet == null)
                return false;

            return true;
        }

        #endregion

        #region Public methods

        public string Name
        {
            get
            {
                if (!CheckDocument()) throw new InvalidOperationException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

                return _excelWorksheet.Name;
            }
            set
            {
                if (!CheckDocument()) throw new InvalidOperationException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);
                try
                {
                    // Excel refuses invalid or duplicate sheet names, and that COM error is
                    // rethrown as ComInteropException.
                    _excelWorksheet.Name = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Name_ComInteropException, comExc);
                }
            }
        }

        public ExcelRange GetRange(int l1, int c1)
        {
            if (!CheckDocument()) throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

            try
            {
                // l1 and c1 go to Cells as row then column, both counted from 1 in Excel, so (1,
                // 1) is A1; a zero or negative index makes Excel raise a COM error.
                NetOffice.ExcelApi.Range cellule = _excelWorksheet.Cells[l1, c1];

                return cellule == null ? null : new ExcelRange(cellule);
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Range_ComInteropException, comExc);
            }
        }

        public ExcelRange GetRange(int l1, int c1, int l2, int c2)
        {
            if (!CheckDocument()) throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

            try
            {
                NetOffice.ExcelApi.Range cellule1 = _excelWorksheet.Cells[l1, c1];
                NetOffice.ExcelApi.Range cellule2 = _excelWorksheet.Cells[l2, c2];

                // The two cells are opposite corners of a rectangle: (2, 1, 4, 3) gives A2 and C4,
                // hence A2:C4. The non-short-circuit | evaluates both null tests.
                NetOffice.ExcelApi.Range objet = (cellule1 == null | cellule2 == null) ? null : _excelWorksheet.Range(cellule1, cellule2);

                return objet == null ? null : new ExcelRange(objet);
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Range_ComInteropException, comExc);
            }
        }

        public ExcelRange GetRange(object cell1)
        {
            return GetRange(cell1, null);
        }

        public ExcelRange GetRange(object cell1, object cell2)
        {
            if (!CheckDocument()) throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

            try
            {
                // A null cell2 is replaced by Missing.Value so Range receives one argument, such
                // as "B2:D5" or a defined name. An explicit null cell2 from the caller behaves the
                // same way.
                NetOffice.ExcelApi.Range cellule = cell2 == null ? _excelWorksheet.Range(cell1, Missing.Value) : _excelWorksheet.Range(cell1, cell2);
                return cellule == null ? null : new ExcelRange(cellule);
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Range_ComInteropException, comExc);
            }
        }

        #endregion

        #region IDisposable Support
        private bool _disposedValue = false;

        private void Dispose(bool disposing)
        {
            // Only sets the flag; the wrapped sheet is left untouched.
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
