using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public class HttpsUrlAttribute : ValidationAttributeBase
    {
        public override bool IsValid(object value)
        {
            if (value == null)
                return true;

            string input = value as string;
            return input != null && input.StartsWith("https://", System.StringComparison.OrdinalIgnoreCase);
        }

        protected override string GetErrorMessage()
        {
            return "The value is not a valid fully-qualified https url.";
        }
    }
}
