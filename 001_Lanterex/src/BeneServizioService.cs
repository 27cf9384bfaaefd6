using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
	/// <summary>
	/// Service class for all operations regarding <see cref="BeneServizio"/> entities.
	/// </summary>
	/// <example>
	/// For examples, see the service classes for <see cref="ArticoloService"/>.
	/// </example>
	public class BeneServizioService : CompanyServiceBase<BeneServizio>
	{
		/// <summary>
		/// Posts <see cref="BeneServizioComputeData"/>, performs all calculations and returns the results.
		/// </summary>
		/// <param name="computeData">Bene-servizio compute data</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response{BeneServizioComputeResult}.Result"/> will be set to a <see cref="BeneServizioComputeResult"/> instance containing all computed values.</returns>
		public async Task<Response<BeneServizioComputeResult>> Compute(BeneServizioComputeData computeData, RequestSettings settings = null)
		{
			// A null argument is rejected before any settings are resolved or validated.
			if (computeData == null)
				throw new ArgumentNullException(nameof(computeData));

			if (settings == null)
				settings = Configuration.RequestSettings;

			RequestHelpers.ValidateRequestSettings(settings);

			// The compute endpoint performs a calculation only; nothing is saved, so the cache is
			// not cleared afterwards.
			var url = new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Configuration.Endpoints[typeof(BeneServizio)]}/compute");

			return (await ResponseHelpers.PrepareResponse<BeneServizioComputeResult>(await RestClient.Post(url, computeData, settings.TokenAuthentication)).ConfigureAwait(false)).Response;
		}

		/// <summary>
		/// Does the same thing as <see cref="Compute(BeneServizioComputeData, RequestSettings)"/>, but it accepts a <see cref="BeneServizio"/> instance instead of <see cref="BeneServizioComputeData"/> and returns a new instance with only the computed properties set.
		/// </summary>
		/// <param name="beneServizio">Bene/servizio entity.</param>
		/// <param name="ivaEsclusa">Explicitly specifies whether the document is IVA included or IVA excluded. Default value is <b>true</b> (IVA excluded).</param>
		/// <param name="settings">Settings (company id, authentication, base url) to use for this request.<br />If no settings is provided, the value of <see cref="Configuration.RequestSettings"/> will be used.</param>
		/// <returns>If successful, <see cref="Response.Result"/> will be set to the entity.</returns>
		public async Task<Response<BeneServizio>> Compute(BeneServizio beneServizio, bool ivaEsclusa = true, RequestSettings settings = null)
		{
			// A null beneServizio throws a NullReferenceException here, before any request is
			// made.
			var computeData = new BeneServizioComputeData
			{
				Sconto1 = beneServizio.Sconto1 ?? 0M,
				Sconto2 = beneServizio.Sconto2 ?? 0M,
				Sconto3 = beneServizio.Sconto3 ?? 0M,
				Sconto4 = beneServizio.Sconto4 ?? 0M,
				ScontoIncondizionato = beneServizio.ScontoIncondizionato ?? 0M,
				Prezzo = beneServizio.Prezzo ?? 0M,
				PrezzoIvato = beneServizio.PrezzoIvato ?? 0M,
				Quantità = beneServizio.Quantità ?? 0M,
				CausaleIvaId = beneServizio.CausaleIvaId,
				ListinoId = beneServizio.ListinoId,
				IvaEsclusa = ivaEsclusa
			};

			// Settings handling and validation happen inside the overload that takes compute data.
			var response = await Compute(computeData, settings).ConfigureAwait(false);

			// When the call fails, Result is null and the entity is returned unchanged.
			if (response.Result != null)
			{
				// Only these four computed values are copied back; the other properties keep the
				// values the caller passed in.
				beneServizio.Prezzo = response.Result.Prezzo;
				beneServizio.PrezzoIvato = response.Result.PrezzoIvato;
				beneServizio.Importo = response.Result.Importo;
				beneServizio.PrezzoScontato = response.Result.PrezzoScontato;
			}

			// The response metadata is copied so the caller still sees the status, problem details
			// and rate limit values of the compute call.
			return new Response<BeneServizio>
			{
				HttpResponseMessage = response.HttpResponseMessage,
				ProblemDetails = response.ProblemDetails,
				ReadCount = response.ReadCount,
				ReadTotalCount = response.ReadTotalCount,
				RateLimitLimit = response.RateLimitLimit,
				RateLimitRemaining = response.RateLimitRemaining,
				RateLimitReset = response.RateLimitReset,
				Result = beneServizio
			};
		}

		/// <summary>
		/// PROTECTED OPERATION. Throws a <see cref="NotSupportedException"/>.
		/// </summary>
		public override Task<Response<BeneServizio>> Add(BeneServizio instance, RequestSettings settings = null)
		{
			// The standard create, read, update and delete operations are blocked for this entity;
			// only Compute can be used.
			throw new NotSupportedException();
		}

		/// <summary>
		/// PROTECTED OPERATION. Throws a <see cref="NotSupportedException"/>.
		/// </summary>
		public override Task<Response<BeneServizio>> Delete(int id, RequestSettings settings = null)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// PROTECTED OPERATION. Throws a <see cref="NotSupportedException"/>.
		/// </summary>
		public override Task<Response<BeneServizio>> Get(int id, ExpandOptions<BeneServizio> options = null, bool refresh = false, RequestSettings settings = null)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// PROTECTED OPERATION. Throws a <see cref="NotSupportedException"/>.
		/// </summary>
		public override Task<Response<List<BeneServizio>>> List(ListOptions<BeneServizio> options = null, bool refresh = false, RequestSettings settings = null)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// PROTECTED OPERATION. Throws a <see cref="NotSupportedException"/>.
		/// </summary>
		public override Task<Response<BeneServizio>> Update(BeneServizio instance, RequestSettings settings = null)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// PROTECTED OPERATION. Throws a <see cref="NotSupportedException"/>.
		/// </summary>
		public override Task<Response<List<DistinctPropertyGroup>>> Distinct(DistinctOptions options, bool refresh = false, RequestSettings settings = null)
		{
			throw new NotSupportedException();
		}
	}
}
