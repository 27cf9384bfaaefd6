using System;

namespace Lanterex
{
    /// <summary>
    /// Represents some setting for the this services during requests
    /// </summary>
    public class RequestSettings
    {
        /// <summary>
        /// Gets or sets a string which represents the base address of the Lanterex service
        /// </summary>
        public Uri BaseAddress { get; set; }

        /// <summary>
        /// Gets or sets a object which represents the token credentials used for each requests
        /// </summary>
        public TokenAuthentication TokenAuthentication { get; set; }

        /// <summary>
        /// Gets or sets a object which represents the basic authentication credentials
        /// when it is used instead the token
        /// </summary>
        public BasicAuthentication BasicAuthentication { get; set; }

        /// <summary>
        /// Gets or sets the company Id request header
        /// </summary>
        public int CompanyId { get; set; }

        /// <summary>
        /// Gets or sets a flag indicating whether to override the API validation
        /// </summary>
        public bool ValidationOverride { get; set; }
    }
}
