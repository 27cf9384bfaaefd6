using System;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Base class for service classes that deal specifically and entirely with read-write and non-company entities.<br />
	/// This is itself an abstract class meant to be derived by other service implementations.<br />
	/// Implements <see cref="IService{T}"/>.
	/// </summary>
	/// <typeparam name="T">Type of the entity for this service.</typeparam>
	public abstract class ServiceBase<T> : ReadOnlyServiceBase<T>, IService<T> where T : IEntity
	{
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

			RequestHelpers.ValidateRequestSettings(settings);
			
			// Entities of this base are not company scoped, so the path holds only the entry
			// point, the endpoint and the id.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Delete(new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{Configuration.Endpoints[typeof(T)]}/{id}"), settings.TokenAuthentication)).ConfigureAwait(false)).Response;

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
		public virtual async Task<Response<T>> Add(T instance, RequestSettings settings = null)
		{
			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			if (instance == null)
				throw new ArgumentNullException(nameof(instance));

			// The instance is posted as the request body to the collection endpoint.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Post(new Uri(settings.BaseAddress, RequestHelpers.CustomerEntryPoint + "/" + Configuration.Endpoints[typeof(T)]), instance, settings.TokenAuthentication)).ConfigureAwait(false)).Response;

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
		public virtual async Task<Response<T>> Update(T instance, RequestSettings settings = null)
		{
			// Here the instance is checked first, so a null instance throws even before the
			// default settings are resolved.
			if (instance == null)
				throw new ArgumentNullException(nameof(instance));

			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);
			
			// The resource id is taken from the instance's Id property.
			var r = (await ResponseHelpers.PrepareResponse<T>(await RestClient.Put(new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{Configuration.Endpoints[typeof(T)]}/{instance.Id}"), instance, settings.TokenAuthentication)).ConfigureAwait(false)).Response;

			// if the request was successful, remove entries from the cache
			if (r.IsSuccess)
				CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);

			return r;
		}
	}
}
