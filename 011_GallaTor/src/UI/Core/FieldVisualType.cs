/*
 * Control kind for a field, implicitly numbered from 0 for TextBox to 6 for DecimalTextBox.
 */
namespace GallaTor.UI.Core
{
    public enum FieldVisualType
    {
        TextBox,
        CheckBox,
        ComboBox,
        DateTextBox,
        Image,
        Icon,
        DecimalTextBox
    }
}
