using System;
using System.Net.Http;

namespace Lanterex
{
    /// <summary>
    /// A response of the API, with the rate limit read from its headers.
    /// </summary>
    public interface IResponse
    {
        HttpResponseMessage HttpResponseMessage { get; }

        string RateLimitLimit { get; set; }

        int? RateLimitRemaining { get; set; }

        DateTime? RateLimitReset { get; set; }
    }
}
