/*
 * Turns an HttpResponseMessage from RestClient into one of the Response types. Each of the three
 * preparers wraps the message, fills the rate-limit fields from headers through
 * ParseRateLimitHeaders, and then reads the body according to the status. A status outside 200–299
 * fills ProblemDetails from JSON, while a success fills a typed Result, a byte array, or a file on
 * disk. When the body is absent or has zero length, ProblemDetails stays an empty instance and
 * Result stays unset.
 */
using System;
using System.IO;
using System.Linq;
using System.Text.Json;
using System.Threading.Tasks;
using System.Net.Http;

namespace Lanterex
{
    /// <summary>
    /// A set of helpers and extension methods for manipulating request and response objects.
    /// </summary>
    public static class ResponseHelpers
    {
        /// <summary>
        /// Returns the parsed response paired with the first X-Token header value, or null when
        /// that header is absent; callers such as AccountService may discard the token.
        /// </summary>
        public static async Task<(Response<T> Response, string Token)> PrepareResponse<T>(HttpResponseMessage httpResponseMessage)
        {
            // ProblemDetails starts as an empty instance, so a caller like NewInstance can read
            // Title on a failed reply with no body (Title is then null).
            var response = new Response<T>
            {
                HttpResponseMessage = httpResponseMessage,
                ProblemDetails = new ProblemDetails()
            };

            ParseRateLimitHeaders(response);
            var token = httpResponseMessage.Headers.TryGetValues("X-Token", out var values) ? values.First() : null;

            // int.TryParse on null returns false, so a missing header leaves ReadTotalCount null
            // rather than 0; a header of "250" gives 250. Only the first header value is used.
            if (int.TryParse(httpResponseMessage.Headers.TryGetValues("X-Read-TotalCount", out values) ? values.First() : null, out var totalCount))
                response.ReadTotalCount = totalCount;
            if (int.TryParse(httpResponseMessage.Headers.TryGetValues("X-Read-Count", out values) ? values.First() : null, out var count))
                response.ReadCount = count;

            // Only a length of exactly 0 stops here; a null ContentLength (unknown size) goes on,
            // and the body is read as a string.
            if (httpResponseMessage.Content == null ||
                httpResponseMessage.Content.Headers.ContentLength == 0)
                return (response, token);

            var responseJson = await httpResponseMessage.Content.ReadAsStringAsync();

            if (string.IsNullOrEmpty(responseJson))
                return (response, token);

            // Case-insensitive matching lets camelCase JSON names fill PascalCase properties, and
            // Preserve makes the reader resolve $id/$ref/$values metadata in the payload.
            var serializerSettings = new JsonSerializerOptions
            {
                PropertyNameCaseInsensitive = true,
                ReferenceHandler = System.Text.Json.Serialization.ReferenceHandler.Preserve
            };

            // IsSuccessStatusCode covers 200–299, so any other status, 3xx included, is parsed as
            // ProblemDetails and replaces the empty one; only a success is parsed as T.
            if (!httpResponseMessage.IsSuccessStatusCode)
                response.ProblemDetails = JsonSerializer.Deserialize<ProblemDetails>(responseJson, serializerSettings);
            else
                response.Result = JsonSerializer.Deserialize<T>(responseJson, serializerSettings);
            return (response, token);
        }

        /// <summary>
        /// Raw-bytes variant: no token and no read counts are taken, only rate-limit headers and
        /// the body.
        /// </summary>
        public static async Task<Response> PrepareResponse(HttpResponseMessage httpResponseMessage)
        {
            var response = new Response
            {
                HttpResponseMessage = httpResponseMessage,
                ProblemDetails = new ProblemDetails()
            };

            ParseRateLimitHeaders(response);

            if (httpResponseMessage.Content == null ||
                httpResponseMessage.Content.Headers.ContentLength == 0)
                return response;

            // With a null ContentLength, "> 0" is false, so a failed reply of unknown length takes
            // the byte branch and lands in Result, with ProblemDetails left empty. These
            // serializer options have no Preserve handling.
            if (!httpResponseMessage.IsSuccessStatusCode && httpResponseMessage.Content.Headers.ContentLength > 0)
            {
                var responseJson = await httpResponseMessage.Content.ReadAsStringAsync();
                response.ProblemDetails =
                    JsonSerializer.Deserialize<ProblemDetails>(responseJson, new JsonSerializerOptions { PropertyNameCaseInsensitive = true });
            }
            else
            {
                using (var ms = new MemoryStream())
                {
                    var reader = await httpResponseMessage.Content.ReadAsStreamAsync();

                    try
                    {
                        // The stream is rewound before copying when it can seek; one that cannot
                        // is copied from where it stands.
                        if (reader.CanSeek) reader.Seek(0, SeekOrigin.Begin);
                        await reader.CopyToAsync(ms);
                        response.Result = ms.ToArray();
                    }
                    catch (NotSupportedException)
                    {
                        // Unable to seek the stream?
                        // Just return the response without a result
                        return response;
                    }
                }
            }

            return response;
        }

        /// <summary>
        /// Writes a successful body to a file and reports its relative name in FileName; a failed
        /// body with content becomes ProblemDetails and FileName stays null.
        /// </summary>
        public static async Task<FileResponse> PrepareFileResponse(HttpResponseMessage httpResponseMessage)
        {
            var response = new FileResponse
            {
                HttpResponseMessage = httpResponseMessage,
                ProblemDetails = new ProblemDetails()
            };

            ParseRateLimitHeaders(response);

            if (httpResponseMessage.Content == null ||
                httpResponseMessage.Content.Headers.ContentLength == 0)
                return response;

            if (!httpResponseMessage.IsSuccessStatusCode && httpResponseMessage.Content.Headers.ContentLength > 0)
            {
                var responseJson = await httpResponseMessage.Content.ReadAsStringAsync();
                response.ProblemDetails = JsonSerializer.Deserialize<ProblemDetails>(responseJson,
                    new JsonSerializerOptions { PropertyNameCaseInsensitive = true });
            }
            else
            {
                // The file is written to the current working directory under a random name. Only
                // application/zip replies, with or without parameters, get a ".zip" extension.
                response.FileName = Path.GetRandomFileName();
                // For example, a random "k3d9f2qa.x1b" becomes "k3d9f2qa.zip"; any other media
                // type keeps the random extension.
                if (httpResponseMessage.Content.Headers.ContentType?.MediaType == "application/zip")
                    response.FileName = Path.GetFileNameWithoutExtension(response.FileName) + ".zip";

                using (var ms = new MemoryStream())
                {
                    var reader = await httpResponseMessage.Content.ReadAsStreamAsync();

                    try
                    {
                        // The stream is rewound when it can seek; one that cannot is copied from
                        // where it stands.
                        using (FileStream fs = File.Create(response.FileName))
                        {
                            if (reader.CanSeek) reader.Seek(0, SeekOrigin.Begin);
                            // File.Create truncates an existing file of the same name. If
                            // NotSupportedException is raised, the response still comes back with
                            // FileName set.
                            await reader.CopyToAsync(fs);
                            fs.Close();
                        }
                    }
                    catch (NotSupportedException)
                    {
                        // Unable to seek the stream?
                        // Just return the response as it is
                        return response;
                    }
                }
            }

            return response;
        }

        /// <summary>
        /// Shared by all three preparers. The limit is kept as the raw string and the remaining
        /// count as an int. The reset time goes through DateTime.TryParse under the current
        /// culture, so a value that culture cannot read as a date leaves RateLimitReset null.
        /// </summary>
        private static void ParseRateLimitHeaders(this IResponse response)
        {
            if (response.HttpResponseMessage.Headers.TryGetValues("X-Rate-Limit-Limit", out var values))
                response.RateLimitLimit = values.First();
            if(int.TryParse(response.HttpResponseMessage.Headers.TryGetValues("X-Rate-Limit-Remaining", out values) ? values.First() : null, out var remaining))
                response.RateLimitRemaining = remaining;
            if (System.DateTime.TryParse(response.HttpResponseMessage.Headers.TryGetValues("X-Rate-Limit-Reset", out values) ? values.First() : null, out var reset))
                response.RateLimitReset = reset;
        }
    }
}
