using System;
using System.Net.Http;

namespace Lanterex
{
    /// <summary>
    /// Represents the base class for a http response
    /// </summary>
    public abstract class BaseResponse : IResponse
    {
        /// <summary>
        /// Gets or sets the raw http response
        /// </summary>
        public HttpResponseMessage HttpResponseMessage { get; set; }

        /// <summary>
        /// Gets a flag indicating whether the request success
        /// </summary>
        public bool IsSuccess { get { return HttpResponseMessage.IsSuccessStatusCode; } }

        /// <summary>
        /// Gets or sets the problem details
        /// </summary>
        public ProblemDetails ProblemDetails { get; set; }

        /// <summary>
        /// When paginating, returns the total number of records available; the range returned
        /// is specified with the PaginationOptions class.
        /// </summary>
        public int? ReadTotalCount { get; set; }

        /// <summary>
        /// When paginating, returns the total number of records returned; the range returned
        /// is specified with the PaginationOptions class.
        /// </summary>
        public int? ReadCount { get; set; }

        /// <summary>
        /// Gets or sets the rate limit reported by the service
        /// </summary>
        public string RateLimitLimit { get; set; }

        /// <summary>
        /// Gets or sets the number of requests remaining in the current rate limit window
        /// </summary>
        public int? RateLimitRemaining { get; set; }

        /// <summary>
        /// Gets or sets the time when the current rate limit window resets
        /// </summary>
        public DateTime? RateLimitReset { get; set; }
    }
}
