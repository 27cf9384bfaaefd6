/*
 * Pairs a display string with a value; when the value is omitted or null, the display string
 * becomes the value.
 */
namespace Lanterex
{
    public class ValoreAmmesso
    {
        public ValoreAmmesso(string display, object? value = null)
        {
            Display = display;
            Value = value ?? display;
        }

        public string Display { get; }

        public object Value { get; }
    }
}
