using System;
using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Logs users in against the admin service.
    /// </summary>
    public static class SessionManager
    {
        /// <summary>
        /// Path of the authentication endpoint under the admin entry point.
        /// </summary>
        private static readonly string LoginEndpoint = $"{RequestHelpers.AdminEntryPoint}/authenticate";

        /// <summary>
        /// Returns the parsed result together with the token of the X-Token header; no token is required.
        /// </summary>
        public static async Task<(Response<LoginResult> Response, string Token)> Login(string userName, string password)
        {
            // Validate parameters
            if (userName == null) throw new ArgumentNullException(nameof(userName));
            // Empty strings are sent as they are; only null is rejected.
            if (password == null) throw new ArgumentNullException(nameof(password));

            // Prepare login object
            Authenticate authentication = new Authenticate { UserName = userName, Password = password };

            // Fire request
            return await ResponseHelpers.PrepareResponse<LoginResult>(await RestClient.Post(new Uri(Lanterex.Configuration.AdminServiceBaseAddress(), LoginEndpoint), authentication));
        }
    }
}
