using System;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Base class for service classes that deal specifically and entirely with company entities that are read-write.<br />
	/// This is itself an abstract class meant to be derived by other service implementations.<br />
	/// Implements <see cref="ICompanyService{T}"/>.
	/// </summary>
	/// <typeparam name="T">Type of the entity for this service.</typeparam>
	public abstract class CompanyServiceBase<T> : ReadOnlyCompanyService<T>, ICompanyService<T> where T : IEntity
	{
		/// <summary>
		/// Deletes an existing entity.
		/// </summary>
		/// <param name="id">Unique identifier of the entity.</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the entity; otherwise will be <b>null</b>.</returns>
		public virtual async Task<Response<T>> Delete(int id, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			var url = new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}/{id}");

			// The authentication is captured before the request so the same token is used for the
			// request and for clearing the cache.
			var ta = settings.TokenAuthentication;

			// Failed deletes leave the cache alone; only a successful response triggers the prefix
			// removal below.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Delete(url, settings.TokenAuthentication)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(ta.Token);

			return r;
		}

		/// <summary>
		/// Adds a new instance of this entity.
		/// </summary>
		/// <param name="instance">An instance to add.</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the added entity.</returns>
		public virtual async Task<Response<T>> Add(T instance, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			if (instance == null)
				throw new ArgumentNullException(nameof(instance));

			// The validation override flag is sent as a query parameter only when it is set;
			// otherwise the URL has no query string.
			var url = new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}{(settings.ValidationOverride ? "?validationoverride=true" : "")}");

			var ta = settings.TokenAuthentication;
			// The token captured before the call is reused after it for cache removal.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Post(url, instance, ta)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(ta.Token);

			return r;
		}

		/// <summary>
		/// Updates an existing instance of this entity.
		/// </summary>
		/// <param name="instance">An instance to update.</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the updated entity.</returns>
		public virtual async Task<Response<T>> Update(T instance, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			if (instance == null)
				throw new ArgumentNullException(nameof(instance));

			// The id in the path comes from the instance, and the override flag is appended after
			// it as a query string.
			var url = new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}/{instance.Id}{(settings.ValidationOverride ? "?validationoverride=true" : "")}");

			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Put(url, instance, settings.TokenAuthentication)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);

			return r;
		}

		/// <summary>
		/// Returns a new instance of this entity pre-populated with default values.
		/// </summary>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to a new instance of this entity of type <typeparamref name="T"/>.</returns>
		public virtual async Task<Response<T>> NewInstance(RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			// The "new" path segment asks the server for an instance filled with defaults; nothing
			// is stored and the cache is not touched.
			var url = new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(T)]}/new");

			// This always goes straight to the client rather than through the cached GET helper,
			// so each call returns a fresh template.
			return (await ResponseHelpers.PrepareResponse<T>(await RestClient.Get(url, settings.TokenAuthentication)).ConfigureAwait(false)).Response;
		}
	}
}
