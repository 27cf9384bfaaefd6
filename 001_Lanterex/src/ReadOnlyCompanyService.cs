using LazyCache.Providers;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Base class for service classes that deal specifically and entirely with read-only company entities.<br />
	/// This is itself an abstract class meant to be derived by other service implementations.<br />
	/// Implements <see cref="IReadOnlyCompanyService{T}"/>.
	/// </summary>
	/// <typeparam name="T">Type of the entity for this service.</typeparam>
	public abstract class ReadOnlyCompanyService<T> : IReadOnlyCompanyService<T> where T : IEntity
	{
		/// <summary>
		/// Gets a specific entity for the specified company.
		/// </summary>
		/// <param name="id">Unique identifier of the entity.</param>
		/// <param name="options">Options for specifying properties and related entities to be included in the response.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the entity; otherwise will be <b>null</b>.</returns>
		public virtual async Task<Response<T>> Get(int id, ExpandOptions<T> options = null, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			// Company requests validate without the admin flag and build the URL from the settings
			// base address and company id.
			RequestHelpers.ValidateRequestSettings(settings);

			var query = "";

			if (options != null)
				query = $"?{options.ToQueryString()}";

			// The refresh flag is passed on so the caller can bypass a cached copy of this entity.
			return (await ResponseHelpers.PrepareResponse<T>(await RequestHelpers.PerformGetRequest(new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}/{id}{query}"), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}

		/// <summary>
		/// Returns a <see cref="List{T}"/> representing all the entities for the current company.
		/// </summary>
		/// <param name="options">Options for specifying which properties to include, pagination and sorting. If <b>null</b> all properties will be included by default and sorting will be according to the default setting for the specified entity.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to a <see cref="List{T}"/> instance containing all the entities.</returns>
		public virtual async Task<Response<List<T>>> List(ListOptions<T> options = null, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			var query = "";

			// With null options no query string is added, so all properties come back with the
			// default sorting for the entity.
			if (options != null)
				query = $"?{options.ToQueryString()}";

			return (await ResponseHelpers.PrepareResponse<List<T>>(await RequestHelpers.PerformGetRequest(new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}{query}"), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}

		/// <summary>
		/// Returns a <see cref="List{T}"/> containing a <see cref="DistinctPropertyGroup"/> instance for each distinct occurence of the value for the specified property.
		/// </summary>
		/// <param name="options">Options specifying the property for which to return distinct values, any grouping, filtering, pagination and sorting.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to a <see cref="List{T}"/> instance.</returns>
		public virtual async Task<Response<List<DistinctPropertyGroup>>> Distinct(DistinctOptions options, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			// Unlike List, options are required here because they name the property whose distinct
			// values are requested.
			if (options == null)
				throw new ArgumentNullException(nameof(options));

			// The query string is always present, since options can never be null at this point.
			var query = $"?{options.ToQueryString()}";

			// The distinct path segment comes after the entity endpoint and before the query.
			return (await ResponseHelpers.PrepareResponse<List<DistinctPropertyGroup>>(await RequestHelpers.PerformGetRequest(new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}/distinct{query}"), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}
	}
}
