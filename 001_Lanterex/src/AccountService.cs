using System;
using System.Threading.Tasks;

namespace Lanterex
{
    /// <summary>
    /// Provides specific crud methods for the <see cref="Account"/> entity
    /// </summary>
    public class AccountService : AdminServiceBase<Account>
    {
        /// <summary>
        /// Changes the current password of the user's account
        /// </summary>
        public async Task<Response<Account>> ChangePassword(AccountChangePassword options,
            RequestSettings settings = null)
        {
            if (options == null)
                throw new ArgumentNullException(nameof(options));

            if (settings == null)
                settings = Configuration.RequestSettings;

            // This only validates the credentials; the URI is always built from the admin base
            // address, whatever BaseAddress holds.
            RequestHelpers.ValidateRequestSettings(settings, true);

            var response = await RestClient.Post(
                new Uri(Configuration.AdminServiceBaseAddress(),
                    $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(Account)]}/changepassword"),
                options, settings.TokenAuthentication);

            // The token returned in the headers is discarded.
            var (responseAs, _) = await ResponseHelpers.PrepareResponse<Account>(response);
            return responseAs;
        }

        /// <summary>
        /// When creating a new account use this method in order to obtain an account template
        /// preset with some default values
        /// </summary>
        public async Task<Response<Account>> NewInstance(RequestSettings settings = null)
        {
            if (settings == null)
                settings = Configuration.RequestSettings;

            RequestHelpers.ValidateRequestSettings(settings, true);

            var response = await RestClient.Get(
                new Uri(Configuration.AdminServiceBaseAddress(),
                    $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(Account)]}/new"),
                settings.TokenAuthentication);

            var (responseAs, _) = await ResponseHelpers.PrepareResponse<Account>(response);
            // Unlike the other methods, a failure here throws instead of returning the response,
            // using the problem title as the message.
            if (!responseAs.IsSuccess)
                throw new ApplicationException(responseAs.ProblemDetails.Title);

            return responseAs;
        }

        /// <summary>
        /// Sends the reset password token to the account's email
        /// </summary>
        public async Task<Response> RequestPasswordReset(RequestPasswordReset requestPasswordReset)
        {
            if (requestPasswordReset == null)
                throw new ArgumentNullException(nameof(requestPasswordReset));

            // Sent without credentials, because the user cannot log in until the reset is done.
            // Only the key headers go out.
            return await ResponseHelpers.PrepareResponse(await RestClient.Post(
                new Uri(Configuration.AdminServiceBaseAddress(),
                    $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(Account)]}/passwordreset"),
                requestPasswordReset, null));
        }

        /// <summary>
        /// Checks if the token format is correct and hasn’t expired
        /// </summary>
        public async Task<Response> ValidateResetToken(string resetToken)
        {
            if (resetToken == null)
                throw new ArgumentNullException(nameof(resetToken));

            // The reset token goes into the URI path escaped, as one segment.
            return await ResponseHelpers.PrepareResponse(await RestClient.Post(
                new Uri(Configuration.AdminServiceBaseAddress(), $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(Account)]}/validateresettoken/{Uri.EscapeDataString(resetToken)}"),
                null));
        }

        /// <summary>
        /// Use this method to confirm the password change operation. When successful, the token
        /// won’t be valid anymore, so users will have to create another token for further requests
        /// </summary>
        public async Task<Response> ConfirmPasswordReset(ConfirmPasswordReset confirmPasswordReset)
        {
            if (confirmPasswordReset == null)
                throw new ArgumentNullException(nameof(confirmPasswordReset));

            // Sent without credentials; the reset token inside the body is what identifies the
            // user.
            return await ResponseHelpers.PrepareResponse(await RestClient.Post(
                new Uri(Configuration.AdminServiceBaseAddress(),
                    $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(Account)]}/newpassword"),
                confirmPasswordReset, null));
        }
    }
}
