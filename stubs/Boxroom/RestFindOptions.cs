// Stand-in for part of Boxroom (served by no registry): the options of WebApiBox.Find.
using System;

namespace Boxroom.Rest
{
    public class RestFindOptions<T>
    {
        /// <summary>When set, sent as If-Modified-Since: only records changed after it come back.</summary>
        public DateTime? IfModifiedSince { get; set; }
    }
}
