/*
 * Wraps the Documento endpoints that go beyond the inherited operations: fetching a new document
 * for a given type, emitting a stored document and computing totals. Each method falls back to
 * Configuration.RequestSettings when none are passed and validates them. It then builds a URI from
 * the base address, the customer entry point, the company id and the endpoint segment registered
 * for Documento, and keeps only the Response part of what ResponseHelpers.PrepareResponse returns.
 * The Documento overload of Compute converts the document into DocumentoComputeData and delegates
 * to the data overload. It then writes the returned totals and up to four RiepiloghiIva entries
 * back into the same Documento instance.
 */
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;

namespace Lanterex
{
    public class DocumentoService : CompanyServiceBase<Documento>
    {
        /// <summary>
        /// The parameterless override throws NotSupportedException on every call. This also applies
        /// when it is reached through a CompanyServiceBase&lt;Documento&gt; reference, so callers
        /// must use the TipoDocumento overload below.
        /// </summary>
        public override Task<Response<Documento>> NewInstance(RequestSettings settings = null) => throw new NotSupportedException("You should use the alternative NewInstance overload instead.");

        /// <summary>
        /// The settings are validated before the argument. TipoDocumento.None is rejected without
        /// any request being sent. Any other member is sent as its integer value in the
        /// TipoDocumento query parameter, so a member whose value is 3 produces
        /// ".../new?TipoDocumento=3".
        /// </summary>
        public async Task<Response<Documento>> NewInstance(TipoDocumento tipoDocumento, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Validate arguments
            if (tipoDocumento == TipoDocumento.None) throw new ArgumentOutOfRangeException(nameof(tipoDocumento));

            // Fire request
            HttpResponseMessage httpResponseMessage = await RestClient.Get(
                new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Lanterex.Configuration.Endpoints[typeof(Documento)]}/new?TipoDocumento={Convert.ToInt32(tipoDocumento)}"), settings.TokenAuthentication);

            // Return response.
            return (await ResponseHelpers.PrepareResponse<Documento>(httpResponseMessage)).Response;
        }

        /// <summary>
        /// The request POSTs to "{documentoId}/emit" with no body, and documentoId is not
        /// range-checked. On success, every cache entry whose key starts with the caller's token is
        /// removed, whether or not Configuration.CacheEnabled is set.
        /// </summary>
        public async Task<Response<Documento>> Emit(int documentoId, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Fire request
            Response<Documento> response = (await ResponseHelpers.PrepareResponse<Documento>(await RestClient.Post(
                new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Lanterex.Configuration.Endpoints[typeof(Documento)]}/{documentoId}/emit"), settings.TokenAuthentication))
                ).Response;

            // Return response
            if (response.IsSuccess) CacheService.RemoveWithPrefix(settings.TokenAuthentication.Token);
            return response;
        }

        /// <summary>
        /// The ivaesclusa=false query is appended only when ivaEsclusa is false, so the default
        /// sends the bare "/compute" path. This overload only returns the server's
        /// DocumentoComputeResult and changes no object passed in.
        /// </summary>
        public async Task<Response<DocumentoComputeResult>> Compute(DocumentoComputeData computeData, bool ivaEsclusa = true, RequestSettings settings = null)
        {
            // Init request settings
            settings ??= Configuration.RequestSettings;

            // Validate request settings
            RequestHelpers.ValidateRequestSettings(settings);

            // Validate parameters
            if (computeData == null) throw new ArgumentNullException(nameof(computeData));
            // Righe must be non-null but may be empty. SpeseDocumento is not checked here and is
            // sent as it stands.
            if (computeData.Righe == null) throw new ArgumentNullException(nameof(computeData.Righe));

            // Fire request
            return (await ResponseHelpers.PrepareResponse<DocumentoComputeResult>(await RestClient.Post(
                new Uri(settings.BaseAddress, $"{RequestHelpers.CustomerEntryPoint}/{settings.CompanyId}/{Lanterex.Configuration.Endpoints[typeof(Documento)]}/compute{(ivaEsclusa ? "" : "?ivaesclusa=false")}"), computeData, settings.TokenAuthentication)
                )).Response;
        }

        /// <summary>
        /// The settings are validated only later, inside the data overload, after all fields have
        /// been copied. A null documento fails with NullReferenceException on the first property
        /// read, before any request is made.
        /// </summary>
        public async Task<Response<Documento>> Compute(Documento documento, bool ivaEsclusa = true, RequestSettings settings = null)
        {
            // Init compute data with values common to Documento and DocumentoComputeData.
            DocumentoComputeData computeData = new DocumentoComputeData()
            {
                ScontoPercentuale = documento.ScontoPercentuale,
                ScontoPagamentoPercentuale = documento.ScontoPagamentoPercentuale,
                CassaPrevidenzialePercentuale = documento.CassaPrevidenzialePercentuale,
                CassaPrevidenzialeCausaleIvaId = documento.CassaPrevidenzialeCausaleIvaId,
                RitenutaIncludeCassaPrevidenziale = documento.RitenutaIncludeCassaPrevidenziale,
                QuotaRitenutaSuImponibile = documento.QuotaRitenutaSuImponibile,
                RitenutaPercentuale = documento.RitenutaPercentuale,
                EnasarcoImporto = documento.EnasarcoImporto,
                AbbuonoImporto = documento.AbbuonoImporto,
                BonusFiscalePercentuale = documento.BonusFiscalePercentuale,
                ScontoIncondizionatoImporto = documento.ScontoIncondizionatoImporto,
                Righe = new List<DocumentoComputeDataBeneServizio>()
            };

            // Init Righe
            if (documento.Righe != null)
            {
                // Only RitenutaFiscale, Importo and CausaleIvaId of each row go into the request,
                // so other row fields cannot change the computed totals.
                foreach (BeneServizio riga in documento.Righe)
                {
                    computeData.Righe.Add(new DocumentoComputeDataBeneServizio()
                    {
                        RitenutaFiscale = riga.RitenutaFiscale,
                        Importo = riga.Importo.Value,
                        CausaleIvaId = riga.CausaleIvaId
                    });
                }
            }

            // Init SpeseDocumento
            computeData.SpeseDocumento = new List<DocumentoComputeDataSpesa>();
            // A null SpeseDocumento becomes an empty list, just as a null Righe does above. The
            // request therefore always carries non-null lists, and the Righe null check in the
            // data overload never fires from this path.
            if (documento.SpeseDocumento != null)
            {
                foreach (SpesaDocumento spesa in documento.SpeseDocumento)
                {
                    computeData.SpeseDocumento.Add(
                        new DocumentoComputeDataSpesa()
                        {
                            CausaleIvaId = spesa.CausaleIvaId,
                            Importo = spesa.Importo
                        }
                    );
                }
            }

            // Fire compute request
            Response<DocumentoComputeResult> response = await Compute(computeData, ivaEsclusa, settings);

            // Update Documento
            DocumentoComputeResult result = response.Result;
            // When the call fails, Result is null and the document is returned unchanged.
            if (result != null)
            {
                // The server's totals overwrite the document's fields in place. EnasarcoImporto
                // and AbbuonoImporto were also sent as inputs, and they are replaced by the
                // returned EnasarcoImporto and TotaleAbbuoni.
                documento.TotaleMerce = result.TotaleMerce;
                documento.TotaleMerceScontata = result.TotaleMerceScontata;
                documento.TotaleImponibile = result.TotaleImponibile;
                documento.TotaleSpeseEsenti = result.TotaleSpeseEsenti;
                documento.TotaleSpeseNonEsenti = result.TotaleSpeseNonEsenti;
                documento.TotaleSpese = result.TotaleSpese;
                documento.TotaleRitenuta = result.TotaleRitenuta;
                documento.TotaleCassaPrevidenziale = result.TotaleCassaPrevidenziale;
                documento.EnasarcoImporto = result.EnasarcoImporto;
                documento.TotaleEsente = result.TotaleEsente;
                documento.TotaleImposta = result.TotaleImposta;
                documento.TotaleSplitPayment = result.TotaleSplitPayment;
                documento.AbbuonoImporto = result.TotaleAbbuoni;
                documento.TotaleDocumento = result.TotaleDocumento;
                documento.BonusFiscaleImporto = result.BonusFiscaleImporto;
                documento.NettoAPagare = result.NettoAPagare;

                // The RiepiloghiIva entries fill the Iva1 to Iva4 slots in list order. With two
                // entries, only Iva1 and Iva2 are set, and Iva3 and Iva4 keep their previous
                // values. A fifth or later entry is ignored. A null list leaves every slot
                // unchanged, because ?.Count yields null and null >= 1 is false.
                if (result.RiepiloghiIva?.Count >= 1)
                {
                    DocumentoComputeResultRiepilogoIva riepilogo = result.RiepiloghiIva[0];
                    documento.Iva1ImponibileLordo = riepilogo.ImponibileLordo;
                    documento.Iva1Imposta = riepilogo.Imposta;
                    documento.Iva1Imponibile = riepilogo.Imponibile;
                    documento.Iva1CausaleIvaId = riepilogo.CausaleIvaId;
                }

                if (result.RiepiloghiIva?.Count >= 2)
                {
                    DocumentoComputeResultRiepilogoIva riepilogo = result.RiepiloghiIva[1];
                    documento.Iva2ImponibileLordo = riepilogo.ImponibileLordo;
                    documento.Iva2Imposta = riepilogo.Imposta;
                    documento.Iva2Imponibile = riepilogo.Imponibile;
                    documento.Iva2CausaleIvaId = riepilogo.CausaleIvaId;
                }

                if (result.RiepiloghiIva?.Count >= 3)
                {
                    DocumentoComputeResultRiepilogoIva riepilogo = result.RiepiloghiIva[2];
                    documento.Iva3ImponibileLordo = riepilogo.ImponibileLordo;
                    documento.Iva3Imposta = riepilogo.Imposta;
                    documento.Iva3Imponibile = riepilogo.Imponibile;
                    documento.Iva3CausaleIvaId = riepilogo.CausaleIvaId;
                }

                if (result.RiepiloghiIva?.Count >= 4)
                {
                    DocumentoComputeResultRiepilogoIva riepilogo = result.RiepiloghiIva[3];
                    documento.Iva4ImponibileLordo = riepilogo.ImponibileLordo;
                    documento.Iva4Imposta = riepilogo.Imposta;
                    documento.Iva4Imponibile = riepilogo.Imponibile;
                    documento.Iva4CausaleIvaId = riepilogo.CausaleIvaId;
                }
            }

            // The returned wrapper copies the HTTP and rate-limit metadata of the inner response,
            // but its Result is always the documento passed in, even when the call failed. A
            // non-null Result therefore does not signal success; check HttpResponseMessage or
            // ProblemDetails instead.
            return new Response<Documento>()
            {
                HttpResponseMessage = response.HttpResponseMessage,
                ProblemDetails = response.ProblemDetails,
                ReadCount = response.ReadCount,
                ReadTotalCount = response.ReadTotalCount,
                RateLimitLimit = response.RateLimitLimit,
                RateLimitRemaining = response.RateLimitRemaining,
                RateLimitReset = response.RateLimitReset,
                Result = documento
            };
        }
    }
}
