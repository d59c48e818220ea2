// Stand-in for ComponentFactory.Krypton.Toolkit (not served): KryptonDateTimePicker, a plain date
// picker whose value can be null (Checked false, ValueNullable DBNull), also without a check box.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit;

public class DateTimePickerDropArgs : CancelEventArgs
{
}

public class KryptonDateTimePicker : DateTimePicker
{
    private bool _checked = true;

    public KryptonDateTimePicker()
    {
        StateCommon = new PaletteTriple(this);
    }

    public PaletteTriple StateCommon { get; }
    public bool AlwaysActive { get; set; }
    public bool AutoShift { get; set; }
    public DateTime CalendarTodayDate { get; set; }
    public string CalendarTodayText { get; set; }
    public string CustomNullText { get; set; }

    public event EventHandler ValueNullableChanged;

    /// <summary>False when the date is null; with a check box, the box's state.</summary>
    public new bool Checked
    {
        get => ShowCheckBox ? base.Checked : _checked;
        set
        {
            if (value == Checked) return;
            _checked = value;
            base.Checked = value;
            OnValueNullableChanged(EventArgs.Empty);
        }
    }

    /// <summary>The date, or DBNull.Value when there is none; null or DBNull clears it.</summary>
    public object ValueNullable
    {
        get => Checked ? Value : DBNull.Value;
        set
        {
            if (value == null || value is DBNull)
            {
                Checked = false;
                return;
            }
            Value = (DateTime)value;
            Checked = true;
        }
    }

    protected virtual void OnValueNullableChanged(EventArgs e) => ValueNullableChanged?.Invoke(this, e);

    protected override void OnValueChanged(EventArgs eventargs)
    {
        base.OnValueChanged(eventargs);
        OnValueNullableChanged(eventargs);
    }

    /// <summary>The calendar is about to open; Cancel set by a handler is not honoured by the plain picker.</summary>
    protected virtual void OnDropDown(DateTimePickerDropArgs e)
    {
    }

    protected override void OnDropDown(EventArgs eventargs)
    {
        base.OnDropDown(eventargs);
        OnDropDown(new DateTimePickerDropArgs());
    }
}
