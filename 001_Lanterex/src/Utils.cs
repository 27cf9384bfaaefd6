using System.Globalization;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json;
using System.Text.Json.Serialization;

namespace Lanterex
{
    public static class Utils
    {
        private static readonly JsonSerializerOptions _serializerOptions;

        /// <summary>
        /// The options are built once and shared, with ReferenceHandler.Preserve so that $id and
        /// $ref metadata in the payload are resolved.
        /// </summary>
        static Utils()
        {
            _serializerOptions = new JsonSerializerOptions() { PropertyNameCaseInsensitive = true, ReferenceHandler = ReferenceHandler.Preserve };
        }

        /// <summary>
        /// Construisce l'oggetto Evento.
        /// </summary>
        /// <param name="json"></param>
        /// <param name="webHookSignature"></param>
        /// <param name="secret"></param>
        /// <param name="tolerance"></param>
        /// <param name="throwOnApiVersionMismatch"></param>
        /// <returns></returns>
        public static Evento ConstructEvent(string json, string webHookSignature, string secret, long tolerance = 5 /* minuti */  *60 /* secondi */, bool throwOnApiVersionMismatch = true)
        {
            // The header is expected to look like "t=<unix seconds>,v1=<hex>"; any other shape
            // throws from the indexing or Substring calls.
            string[] splittedSignature = webHookSignature.Split(',');
            string ts = splittedSignature[0].Substring(2);       //t=1610636417
            // Takes "v1", drops the "v", and gives "1", which is compared with
            // Configuration.ApiVersion.
            string ver = splittedSignature[1].Substring(0, 2).Replace("v", "");  //v1=e7947acbfc484d7369dd21119c889c2e23a3e406b9e27a6e46a6f33ea0f10085
            string v1 = splittedSignature[1].Substring(3);       //v1=e7947acbfc484d7369dd21119c889c2e23a3e406b9e27a6e46a6f33ea0f10085
            // The signed content is the timestamp, a dot, then the raw body, e.g.
            // "1610636417.{...}"; the body must not be reformatted before this call.
            string signedPayload = ts + "." + json;
            DateTime origin = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);
            double unixTime = double.Parse(ts, CultureInfo.InvariantCulture);
            DateTime date = origin.AddSeconds(unixTime);

            // Only events older than the tolerance are rejected; future timestamps pass. The
            // default is 5*60 = 300 seconds.
            if (DateTime.UtcNow.Subtract(date).TotalSeconds > tolerance)
                throw new ApplicationException($"Time tolerance if {tolerance} seconds was exceeded.");

            if (throwOnApiVersionMismatch && ver != Configuration.ApiVersion)
                throw new ApplicationException("Api version mismatch");

            // ASCII encoding turns non-ASCII characters in the secret or body into '?', so the
            // hash covers those bytes.
            ASCIIEncoding encoding = new();
            byte[] keyByte = encoding.GetBytes(secret);
            byte[] messageBytes = encoding.GetBytes(signedPayload);
            using HMACSHA256 hmacsha256 = new(keyByte);
            byte[] hashmessage = hmacsha256.ComputeHash(messageBytes);
            // Lower-case hex with no dashes, matching the header format; compared in constant time.
            string computedSignature = BitConverter.ToString(hashmessage).Replace("-", "").ToLower();

            if (!CryptographicOperations.FixedTimeEquals(encoding.GetBytes(v1), encoding.GetBytes(computedSignature)))
                throw new ApplicationException();

            // Deserialization happens only after the signature check passes.
            Evento evento = JsonSerializer.Deserialize<Evento>(json, _serializerOptions)!;
            DeserializeEventoObject(evento);
            return evento;
        }

        /// <summary>
        /// Deserializza opportunamente l'oggetto 'Evento'. Necessario per eventi provenienti dal servizio.
        /// </summary>
        /// <param name="evento"></param>
        internal static void DeserializeEventoObject(Evento evento)
        {
            if (evento == null)
                return;

            // The prefix of Type before the first dot names a class in the Lanterex namespace, e.g.
            // "Documento.created" gives Lanterex.Documento.
            string classeDaCercare = evento.Type.Split('.')[0];
            Type? type = Type.GetType($"Lanterex.{classeDaCercare}");

            // For unknown types, Object is left as first deserialized.
            if (type == null)
                return;

            // Object is re-serialized to text and parsed again as the resolved concrete type.
            evento.Object = JsonSerializer.Deserialize(evento.Object.ToString()!, type, _serializerOptions)!;
        }

        /// <summary>
        /// Converte una stringa <paramref name="contoRaw"/> rappresentante un conto di un piano dei conti senza i punti in una standard con i punti
        /// </summary>
        /// <param name="contoRaw">Es. "0000000010000011111"</param>
        public static string? ContoRawToConto(string? contoRaw)
        {
            // Splits the raw code into 5-character levels, trims leading spaces, and joins them
            // with dots; e.g. "    1    2" becomes "1.2".
            if (contoRaw == null)
                return null;

            StringBuilder sb = new();

            for (int i = 0; i < contoRaw.Length; i += 5)
            {
                // The length must be a multiple of 5, or Substring throws on the last chunk.
                string livello = contoRaw.Substring(i, 5).TrimStart();
                sb.Append($"{livello}.");
            }

            // Removes the final separator; an empty input returns "".
            return sb.ToString().TrimEnd('.');
        }
    }
}
