using System.Collections.Generic;

namespace Lanterex
{
    /// <summary>
    /// Represents an error message coming from service
    /// </summary>
    public class ProblemDetails
    {
        /// <summary>
        /// Gets or sets the title of the message
        /// </summary>
        public string Title { get; set; }

        /// <summary>
        /// Gets or sets the http status code
        /// </summary>
        public int? Status { get; set; }

        /// <summary>
        /// Gets or sets the message detail
        /// </summary>
        public string Detail { get; set; }

        /// <summary>
        /// Gets or sets a flag indicating the user can override a validation error
        /// </summary>
        public bool Overridable { get; set; }

        /// <summary>
        /// Gets or sets the validation errors
        /// </summary>
        public IDictionary<string, string[]> Errors { get; set; } = new Dictionary<string, string[]>();
    }
}
