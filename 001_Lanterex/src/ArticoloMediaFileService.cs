using System;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Service class for all operations regarding media file entities.
	/// </summary>
	/// <example>
	/// For examples, see the service classes for <see cref="ArticoloService"/>.
	/// </example>
	public class ArticoloMediaFileService : CompanyServiceBase<ArticoloMediaFile>
	{
		/// <summary>
		/// Deletes all the media files for the company specified in <paramref name="settings"/> (or the default settings).
		/// </summary>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.IsSuccess"/> will be <b>true</b> for the returned instance.</returns>
		public async Task<Response> DeleteAll(RequestSettings settings = null)
		{
			// A null argument falls back to the shared default settings, so callers may omit them
			// entirely.
			if (settings == null)
				settings = Configuration.RequestSettings;

			// Validation runs before the URL is built, because the URL reads the base address and
			// company id from these settings.
			RequestHelpers.ValidateRequestSettings(settings);

			// The bulk endpoint removes every media file of the company in one call, not one
			// entity.
			var r = await ResponseHelpers.PrepareResponse(await RestClient.Delete(BulkOperationsUri(settings), settings.TokenAuthentication)).ConfigureAwait(false);

			// if the request was successful and caching is enabled, remove entries from the cache
			if (Configuration.CacheEnabled && r.IsSuccess)
				CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);

			// On failure the cache is left untouched and the response is returned as is.
			return r;
		}

		/// <summary>
		/// Gets <b>all</b> the media files for the company specified in <paramref name="settings"/> (or the default settings) and returns it as a <b>zip</b> archive.<br />
		/// If there are no media files the result instance returned in <see cref="Response.HttpResponseMessage"/> will be <b>null</b>, but <see cref="Response.IsSuccess"/> will be <b>true</b>.
		/// </summary>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.HttpResponseMessage"/> will contain the zip file archive.</returns>
		public async Task<Response> GetAllAsArchive(RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			// The true argument bypasses the cache on every call, so the archive is always fetched
			// fresh.
			return await ResponseHelpers.PrepareResponse(await RequestHelpers.PerformGetRequest(BulkOperationsUri(settings), settings.TokenAuthentication, true)).ConfigureAwait(false);
		}

		/// <summary>
		/// Returns the endpoint part of the URL for this entity for the specified <paramref name="companyId"/>.
		/// </summary>
		/// <param name="companyId">Company id.</param>
		/// <returns>Endpoint.</returns>
		private static string Endpoint(int companyId)
		{
			// The company id sits between the customer entry point and the entity segment; the
			// lookup throws if the entity type has no endpoint configured.
			return $"{RequestHelpers.CustomerEntryPoint}/{companyId}/{Configuration.Endpoints[typeof(ArticoloMediaFile)]}";
		}

		/// <summary>
		/// Returns the endpoint for bulk operations for this service as a <see cref="Uri"/> instance.
		/// </summary>
		/// <param name="settings">Request settings.</param>
		/// <returns>Bulk operations endpoint..</returns>
		private static Uri BulkOperationsUri(RequestSettings settings)
		{
			// With a relative second part, this resolves against the base address; a path on the
			// base address without a trailing slash would lose its last segment.
			return new Uri(settings.BaseAddress, $"{Endpoint(settings.CompanyId)}/bulk");
		}
	}
}
