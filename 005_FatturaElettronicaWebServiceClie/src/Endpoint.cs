using System;
using System.Collections.Generic;

namespace FatturaElettronica.WebService.Core
{
    /// <summary>
    /// The web service's endpoint of each record type, relative to the service's base address.
    /// Client.DataSources starts as this same dictionary; no type is known here, so it starts
    /// empty and a caller adds its types (or sets Client.DataSources).
    /// </summary>
    public static class Endpoint
    {
        public static Dictionary<Type, string> Map { get; } = new Dictionary<Type, string>();
    }
}
