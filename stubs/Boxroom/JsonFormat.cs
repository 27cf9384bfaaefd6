// Stand-in for part of Boxroom (served by no registry): the JSON settings WebApiBox writes and reads with.
using System.Text.Json;

namespace Boxroom.Core
{
    public static class JsonFormat
    {
        /// <summary>Property names as the types declare them; read back in any case.</summary>
        public static JsonSerializerOptions Options { get; } = new JsonSerializerOptions { PropertyNameCaseInsensitive = true };
    }
}
