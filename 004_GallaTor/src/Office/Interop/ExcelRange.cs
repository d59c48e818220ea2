/*
 * Wraps one Excel range object from NetOffice and forwards merge operations and cell properties to
 * it. Each member first runs CheckDocument and then reads or writes the wrapped range. Setters and
 * merge calls catch COMException and rethrow it as ComInteropException, with a message chosen per
 * operation. Getters let COM errors pass through unchanged. ExcelWorksheet.GetRange builds these
 * wrappers, and the constructor is internal, so only the assembly creates them, always from a
 * non-null range. Dispose only marks the object and leaves the wrapped range as it is.
 */
using GallaTor.Extensions;
using System;
using System.Runtime.InteropServices;

namespace GallaTor.Office.Interop
{
    public sealed class ExcelRange : IDisposable
    {
        #region CTOR & local fields

        /// <summary>
        /// The range that every member forwards to. It is readonly and checked for null in the
        /// constructor, so it stays set for the object's whole life.
        /// </summary>
        private readonly NetOffice.ExcelApi.Range _excelRange = null;

        internal ExcelRange(NetOffice.ExcelApi.Range excelRange)
        {
            // A null range fails here with ArgumentNullException rather than later, on first use.
            _excelRange = excelRange ?? throw new ArgumentNullException("excelRange");
        }

        private bool CheckDocument()
        {
            if (_excelRange == null)
                return false;

            return true;
        }

        #endregion

        #region Public Methods

        public void Merge()
        {
            // A failed check here throws ComInteropException, while the properties below throw
            // InvalidOperationException for the same case, so a caller handling both paths must
            // catch both types.
            if (!CheckDocument()) throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

            try
            {
                _excelRange.Merge();
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Range_ComInteropException, comExc);
            }
        }

        /// <summary>
        /// With across true, Excel merges each row of the range into its own merged cell instead of
        /// one block, so A1:C2 gives A1:C1 and A2:C2.
        /// </summary>
        public void Merge(bool across)
        {
            if (!CheckDocument()) throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

            try
            {
                _excelRange.Merge(across);
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Range_ComInteropException, comExc);
            }
        }

        /// <summary>
        /// Splits the merged cells of the range back into single cells; a COM error becomes
        /// ComInteropException with the same message as the merge calls.
        /// </summary>
        public void UnMerge()
        {
            if (!CheckDocument()) throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_ExcelSheetAccessFailed);

            try
            {
                _excelRange.UnMerge();
            }
            catch (COMException comExc)
            {
                throw new ComInteropException(CB_Office_Interop.ExcelWorksheet_Range_ComInteropException, comExc);
            }
        }

        /// <summary>
        /// Returns what Excel displays for the range after number formatting, and it has no setter.
        /// The read is not wrapped in try, so a COMException reaches the caller as is.
        /// </summary>
        public object Text
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.Text;
            }
        }

        /// <summary>
        /// Goes through Excel's Value, which converts dates and currency to .NET types; a
        /// multi-cell range gives a two-dimensional array.
        /// </summary>
        public object Value
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.Value;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                // Only the write is wrapped: a COMException on set becomes ComInteropException,
                // while the getter above lets it through.
                try
                {
                    _excelRange.Value = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_Value_ComInteropException, comExc);
                }
            }
        }

        /// <summary>
        /// Same as Value but through Value2, which leaves dates as serial numbers and currency as
        /// plain doubles.
        /// </summary>
        public object Value2
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.Value2;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.Value2 = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_Value_ComInteropException, comExc);
                }
            }
        }

        /// <summary>
        /// Reads or writes formulas in R1C1 notation, where references are row and column offsets,
        /// so R[-1]C is the cell above; a failed write reports the same message as Value.
        /// </summary>
        public object FormulaR1C1
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.FormulaR1C1;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.FormulaR1C1 = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_Value_ComInteropException, comExc);
                }
            }
        }

        /// <summary>
        /// Returned untyped, so callers must cast it to Excel's Font to use it.
        /// </summary>
        public object Font
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.Font;
            }
        }

        /// <summary>
        /// Format code in its invariant form, such as "0.00"; NumberFormatLocal below reads and
        /// writes the same code in the user's locale form.
        /// </summary>
        public object NumberFormat
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.NumberFormat;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.NumberFormat = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_NumberFormat_ComInteropException, comExc);
                }
            }
        }

        public object NumberFormatLocal
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.NumberFormatLocal;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.NumberFormatLocal = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_NumberFormat_ComInteropException, comExc);
                }
            }
        }

        /// <summary>
        /// Returns the merged block that contains the range, as an untyped object.
        /// </summary>
        public object MergeArea
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.MergeArea;
            }
        }

        /// <summary>
        /// Typed object because Excel returns true, false, or null for a range that mixes merged
        /// and unmerged cells. Assigning true merges the range.
        /// </summary>
        public object MergeCells
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return _excelRange.MergeCells;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.MergeCells = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_NumberFormat_ComInteropException, comExc);
                }
            }
        }

        /// <summary>
        /// The getter unboxes Excel's value straight to the enum, which succeeds only if it arrives
        /// boxed as the enum's underlying type. The setter passes the enum value through to Excel.
        /// </summary>
        public XlHorizontalTextAlign HorizontalAlignment
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return (XlHorizontalTextAlign)_excelRange.HorizontalAlignment;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.HorizontalAlignment = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_HorizontalAlignment_ComInteropException, comExc);
                }
            }
        }

        /// <summary>
        /// Read and written the same way as HorizontalAlignment, with its own failure message.
        /// </summary>
        public XlVerticalTextAlign VerticalAlignment
        {
            get
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                return (XlVerticalTextAlign)_excelRange.VerticalAlignment;
            }
            set
            {
                if (!CheckDocument())
                    throw new InvalidOperationException(CB_Office_Interop.ExcelRange_RangeAccessFailed);

                try
                {
                    _excelRange.VerticalAlignment = value;
                }
                catch (COMException comExc)
                {
                    throw new ComInteropException(CB_Office_Interop.ExcelRange_VerticalAlignment_ComInteropException, comExc);
                }
            }
        }
        #endregion

        #region IDisposable Support
        private bool _disposedValue = false;

        /// <summary>
        /// Only sets the flag; the wrapped range is left untouched and still answers later calls.
        /// </summary>
        private void Dispose(bool disposing)
        {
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
