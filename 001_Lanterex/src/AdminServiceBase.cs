using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Base class for any admin server service of type <typeparamref name="T"/>.
	/// </summary>
	/// <typeparam name="T">Type of the entity for this service.</typeparam>
	public abstract class AdminServiceBase<T> : IService<T> where T : IEntity
	{
		/// <summary>
		/// Gets a specific entity.
		/// </summary>
		/// <param name="id">Unique identifier of the entity.</param>
		/// <param name="expandOptions">Specifies related entities to be included in the response.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the entity; otherwise will be <b>null</b>.</returns>
		public async Task<Response<T>> Get(int id, ExpandOptions<T> expandOptions = null, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			// The extra true flag marks this as an admin request, since the URL below uses the
			// admin base address rather than the settings base address.
			RequestHelpers.ValidateRequestSettings(settings, true);

			// Stays empty when no expand options are given, so the URL then ends at the id with no
			// query string.
			var query = "";

			if (expandOptions != null)
				query = $"?{expandOptions.ToQueryString()}";

			// Only the first item of the tuple returned by PrepareResponse is passed back to the
			// caller.
			return (await ResponseHelpers.PrepareResponse<T>(await RequestHelpers.PerformGetRequest(new Uri(Configuration.AdminServiceBaseAddress(), $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(T)]}/{id}{query}"), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}

		/// <summary>
		/// Returns a <see cref="List{T}"/> representing all the entities.
		/// </summary>
		/// <param name="options">Options for specifying which properties to include, pagination and sorting. If <b>null</b> all properties will be included by default and sorting will be according to the default setting for the specified entity.</param>
		/// <param name="refresh">Specifies whether to bypass the cache (if caching is enabled).</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to a <see cref="List{T}"/> instance containing all the entities.</returns>
		public async Task<Response<List<T>>> List(ListOptions<T> options, bool refresh = false, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			// The options argument has no default here, unlike the other list methods, so callers
			// must pass it even when it is null.
			RequestHelpers.ValidateRequestSettings(settings, true);

			var query = "";

			// A null options object sends no query string, leaving paging and sorting to the
			// server defaults.
			if (options != null)
				query = $"?{options.ToQueryString()}";

			return (await ResponseHelpers.PrepareResponse<List<T>>(await RequestHelpers.PerformGetRequest(new Uri(Configuration.AdminServiceBaseAddress(), RequestHelpers.AdminEntryPoint + "/" + Configuration.Endpoints[typeof(T)] + query), settings.TokenAuthentication, refresh)).ConfigureAwait(false)).Response;
		}

		/// <summary>
		/// Deletes an existing entity.
		/// </summary>
		/// <param name="id">Unique identifier of the entity.</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the entity; otherwise will be <b>null</b>.</returns>
		public virtual async Task<Response<T>> Delete(int id, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings, true);
			
			// Unlike the company delete, this uses the admin base address and has no company id in
			// the path.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Delete(new Uri(Configuration.AdminServiceBaseAddress(), $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(T)]}/{id}"), settings.TokenAuthentication)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);

			return r;
		}

		/// <summary>
		/// Adds a new instance of this entity.
		/// </summary>
		/// <param name="instance">An instance to add.</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the added entity.</returns>
		public async Task<Response<T>> Add(T instance, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings, true);

			// The null check comes after settings validation, so invalid settings are reported
			// before a missing instance.
			if (instance == null)
				throw new ArgumentNullException(nameof(instance));

			// The instance is the request body; any Id it holds is not part of the URL for an add.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Post(new Uri(Configuration.AdminServiceBaseAddress(), RequestHelpers.AdminEntryPoint + "/" + Configuration.Endpoints[typeof(T)]), instance, settings.TokenAuthentication)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);

			return r;
		}

		/// <summary>
		/// Updates an existing instance of this entity.
		/// </summary>
		/// <param name="instance">An instance to update.</param>
		/// <param name="settings">Settings (authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the updated entity.</returns>
		public async Task<Response<T>> Update(T instance, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings, true);

			if (instance == null)
				throw new ArgumentNullException(nameof(instance));

			// The target id is read from the instance itself, so an instance without its Id set is
			// sent to the wrong resource.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Put(new Uri(Configuration.AdminServiceBaseAddress(), $"{RequestHelpers.AdminEntryPoint}/{Configuration.Endpoints[typeof(T)]}/{instance.Id}"), instance, settings.TokenAuthentication)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);

			return r;
		}
	}
}
