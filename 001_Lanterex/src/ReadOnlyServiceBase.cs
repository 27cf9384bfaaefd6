using LazyCache.Providers;
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Base class for service classes that deal with some read-only entities that are not company entities.<br />
	/// This is itself an abstract class meant to be derived by other service implementations.<br />
	/// Implements <see cref="IReadOnlyService{T}"/>.
	/// </summary>
	/// <typeparam name="T">Type of the entity for this service.</typeparam>
	public abstract class ReadOnlyServiceBase<T> : IReadOnlyService<T> where T : IEntity
	{
		/// <summary>
		/// Gets a specific entity.
		/// </summary>
		/// <param name="id">Unique identifier of the entity.</param>
		/// <param name="expandOptions">Specifies related entities to be included in the response.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the entity; otherwise will be <b>null</b>.</returns>
		public virtual async Task<Response<T>> Get(int id, ExpandOptions<T> expandOptions = null, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			// No admin flag and no company id: these entities are reached under the customer entry
			// point directly.
			RequestHelpers.ValidateRequestSettings(settings);

			var query = "";

			if (expandOptions != null)
				query = $"?{expandOptions.ToQueryString()}";

			// The path is the entry point, then the entity endpoint, then the id, with no company
			// segment.
			return (await ResponseHelpers.PrepareResponse<T>(await RequestHelpers.PerformGetRequest(new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{Configuration.Endpoints[typeof(T)]}/{id}{query}"), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}

		/// <summary>
		/// Returns a <see cref="List{T}"/> representing all the entities.
		/// </summary>
		/// <param name="options">Options for specifying pagination and sorting. If <b>null</b> sorting will be according to the default setting for the specified entity.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to a <see cref="List{T}"/> instance containing all the entities.</returns>
		public virtual async Task<Response<List<T>>> List(ListOptions<T> options = null, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			var query = "";

			if (options != null)
				query = $"?{options.ToQueryString()}";

			// Same shape as the Get URL without the id, followed by any paging or sorting query.
			return (await ResponseHelpers.PrepareResponse<List<T>>(await RequestHelpers.PerformGetRequest(new Uri(settings.BaseAddress, RequestHelpers.CustomerEntryPoint + "/" + Configuration.Endpoints[typeof(T)] + query), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}
	}
}
