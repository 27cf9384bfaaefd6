/*
 * Static, process-wide client settings: API key, application id, execution mode, cache switch,
 * request settings, an optional HTTP handler, and a table mapping entity types to API paths. The
 * static constructor fills that table and sets the mode to Production before any member is used.
 * The key and application id stay null until their setters run. AdminServiceBaseAddress reads the
 * current mode to choose its URI, so SetMode must run first for a non-production target. The
 * fields are plain statics with no locking, so a change is seen by every caller in the process.
 */
using System;
using System.Collections.Generic;
using System.Net.Http;

namespace Lanterex
{
  public static class Configuration
  {
    private static ExecutionMode _executionMode;
    private static string _apiKey;
    private static string _applicationId;

    public static bool CacheEnabled { get; set; } = true;

    static Configuration()
    {
      // Adding a type that is already listed makes this initializer throw, and that failure leaves
      // the whole class unusable. Paths have no leading slash, so resolving one against a base
      // ending in /api/ keeps that segment. Paths are not derived from type names: some carry a
      // config/ or tabelle/ prefix, and MovimentoMerceRiga maps to giornalemagazzino.
      Endpoints = new Dictionary<Type, string>
      {
        {typeof(Scadenza), "scadenza"},
        {typeof(Indirizzo), "indirizzo"},
        {typeof(Documento), "documento"},
        {typeof(Account), "account"},
        {typeof(Anagrafica), "anagrafica"},
        {typeof(AreaGeografica), "areageografica"},
        {typeof(Articolo), "articolo"},
        {typeof(Prestazione), "prestazione"},
        {typeof(Azienda), "config/azienda"},
        {typeof(CategoriaAnagrafica), "categoriaanagrafica"},
        {typeof(CategoriaMerceologica), "categoriamerceologica"},
        {typeof(CausaleDocumento), "causaledocumento"},
        {typeof(CausaleIva), "causaleiva"},
        {typeof(CausaleMagazzino), "causalemagazzino"},
        {typeof(Evento), "evento"},
        {typeof(GruppoMerceologico), "gruppomerceologico"},
        {typeof(Listino), "listino"},
        {typeof(Magazzino), "magazzino"},
        {typeof(Marca), "marca"},
        {typeof(ModalitaPagamento), "modalitapagamento"},
        {typeof(Nazione), "nazione"},
        {typeof(Pagamento), "pagamento"},
        {typeof(Produttore), "produttore"},
        {typeof(Reparto), "reparto"},
        {typeof(RisorsaFinanziaria), "risorsafinanziaria"},
        {typeof(Spesa), "spesa"},
        {typeof(Taglia), "taglia"},
        {typeof(Valuta), "valuta"},
        {typeof(Prezzo), "prezzo"},
        {typeof(Preferenze), "preferenze"},
        {typeof(ProgressivoInvio), "progressivoinvio"},
        {typeof(FatturaElettronicaXml), "fatturaelettronicaxml"},
        {typeof(WebHook), "config/webhook"},
        {typeof(ArticoloMediaFile), "articolomediafile"},
        {typeof(DocumentoMediaFile), "documentomediafile"},
        {typeof(FatturaElettronicaXmlTemplate), "fatturaelettronicaxmltemplate"},
        {typeof(NaturaIva), "tabelle/naturaiva"},
        {typeof(CassaPrevidenziale), "tabelle/cassaprevidenziale"},
        {typeof(CodicePagamento), "tabelle/codicepagamento"},
        {typeof(BeneServizio), "beneservizio"},
        {typeof(SpesaDocumento), "spesadocumento"},
        {typeof(ModelloContabile), "modellocontabile"},
        {typeof(RegistrazioneContabile), "registrazionecontabile"},
        {typeof(ContoContabile), "contocontabile"},
        {typeof(CastellettoIva), "castellettoiva"},
        {typeof(MovimentoMerce), "movimentomerce"},
        {typeof(MovimentoMerceRiga), "giornalemagazzino"},
        {typeof(Giacenza), "giacenza"}
      };

      _executionMode = ExecutionMode.Production;
    }

    public static string GetApiKey()
    {
      return _apiKey;
    }

    public static void SetApiKey(string apiKey)
    {
      _apiKey = apiKey;
    }

    public static string GetApplicationId()
    {
      return _applicationId;
    }

    public static void SetApplicationId(string applicationId)
    {
      _applicationId = applicationId;
    }

    public static ExecutionMode GetMode()
    {
      return _executionMode;
    }

    public static void SetMode(ExecutionMode executionMode)
    {
      _executionMode = executionMode;
    }
    
    /// <summary>
    /// Starts as a fresh instance but can be replaced, including with null.
    /// </summary>
    public static RequestSettings RequestSettings { get; set; } = new RequestSettings();

    public static HttpMessageHandler HttpMessageHandler { get; set; }

    /// <summary>
    /// Chooses the base URI from the current mode. For example, after SetMode(ExecutionMode.Test)
    /// it returns the test host. A mode value outside the three listed cases throws
    /// NotImplementedException.
    /// </summary>
    public static Uri AdminServiceBaseAddress()
    {
      switch (GetMode())
      {
        case ExecutionMode.Local:
          return new Uri("https://localhost:5001/api/");
        case ExecutionMode.Test:
          return new Uri("https://testadminws.example/api/");
        case ExecutionMode.Production:
          return new Uri("https://adminws.example/api/");
        default:
          throw new NotImplementedException();
      }
    }

    public static string ApiVersion => "2";

    public static string AdminApiVersion => "2";

    public static Dictionary<Type, string> Endpoints { get; }
  }
}
