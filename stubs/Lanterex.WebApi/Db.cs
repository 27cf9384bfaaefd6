// Stand-in for the real Lanterex20 web API, not the real service: its in-memory data, one store of
// the library's model objects per company and type (company 0 holds what is not company scoped).
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;
using System.Text.Json;

namespace Lanterex.WebApi;

public sealed class Db
{
    private readonly Dictionary<(int, Type), SortedDictionary<int, IEntity>> _sets = new();
    private readonly Dictionary<(int, Type), int> _lastIds = new();

    public Uri CustomerUrl { get; }

    /// <summary>
    /// Login tokens to account ids, and password reset tokens to account ids and expiry.
    /// </summary>
    public Dictionary<string, int> Tokens { get; } = new();
    public Dictionary<string, (int AccountId, DateTime Expires)> ResetTokens { get; } = new();

    public Db(Uri customerUrl)
    {
        CustomerUrl = customerUrl;
        Save(0, new DataBase { Name = "demo", Description = "Database of the stand-in", Active = true, CustomerServerId = 1 });
        Save(0, new Account { DataBaseId = 1, UserName = StandIn.UserName, Password = StandIn.Password, EMail = "demo.user@localhost", Role = AccountRoles.Admin, NomeCognome = "Utente demo" });
        // Two companies, so that an e-invoice sent through the SdI play has someone to receive it.
        foreach (var (nome, vat, sede, code) in new[]
        {
            ("Azienda demo", "11111111115", new SedeLegale { Indirizzo = "Via Roma 1", Cap = "00100", Località = "Roma", Provincia = "RM" }, "AAAAAA1"),
            ("Fornitore demo", "22222222220", new SedeLegale { Indirizzo = "Via Milano 2", Cap = "20100", Località = "Milano", Provincia = "MI" }, "BBBBBB2")
        })
        {
            var azienda = (Azienda)Save(0, new Azienda { Nome = nome });
            Save(azienda.Id, new Preferenze { RagioneSociale1 = nome, PartitaIva = vat, SedeLegale = sede, CodiceDestinatario = code, DecimaliPrezzoUnitario = 2 });
        }
    }

    public SortedDictionary<int, IEntity> Set(int company, Type type)
    {
        if (!_sets.TryGetValue((company, type), out var set))
            _sets[(company, type)] = set = new SortedDictionary<int, IEntity>();
        return set;
    }

    public IEnumerable<T> All<T>(int company) => Set(company, typeof(T)).Values.Cast<T>();

    public T Find<T>(int company, int? id) where T : class => Find(company, typeof(T), id) as T;

    public IEntity Find(int company, Type type, int? id) => id is int i && Set(company, type).TryGetValue(i, out var e) ? e : null;

    /// <summary>
    /// An entity with Id 0 gets the next id of its store; any other replaces the one with its id.
    /// </summary>
    public IEntity Save(int company, IEntity entity)
    {
        _lastIds.TryGetValue((company, entity.GetType()), out var last);
        if (entity.Id == 0) entity.Id = last + 1;
        _lastIds[(company, entity.GetType())] = Math.Max(last, entity.Id);
        Set(company, entity.GetType())[entity.Id] = entity;
        return entity;
    }

    public static string NewToken() => Convert.ToHexString(RandomNumberGenerator.GetBytes(24)).ToLowerInvariant();

    public static T Clone<T>(T value) where T : class =>
        value == null ? null : (T)JsonSerializer.Deserialize(JsonSerializer.SerializeToUtf8Bytes(value, value.GetType(), StandIn.Json), value.GetType(), StandIn.Json);

    /// <summary>
    /// What goes out: a copy, with no password.
    /// </summary>
    public static object Out(IEntity entity)
    {
        var copy = Clone(entity);
        if (copy is Account account) account.Password = null;
        return copy;
    }

    /// <summary>
    /// Runs the validation attributes of the model's properties. The formal checks of Italian codes
    /// (VAT number, fiscal code, IBAN) may be overridden by the caller; the others may not.
    /// </summary>
    public static void Validate(object entity, bool validationOverride)
    {
        var errors = new Dictionary<string, List<string>>();
        var overridable = true;
        foreach (var property in entity.GetType().GetProperties().Where(p => p.GetIndexParameters().Length == 0))
            foreach (var attribute in property.GetCustomAttributes(typeof(ValidationAttribute), true).Cast<ValidationAttribute>())
            {
                var result = attribute.GetValidationResult(property.GetValue(entity), new ValidationContext(entity) { MemberName = property.Name });
                if (result == ValidationResult.Success) continue;
                if (!errors.TryGetValue(property.Name, out var list)) errors[property.Name] = list = new List<string>();
                list.Add(result.ErrorMessage);
                overridable &= attribute is VatAttribute or FiscalCodeAttribute or IbanAttribute;
            }
        if (errors.Count > 0 && !(overridable && validationOverride))
            throw new ApiError(400, "Validation failed") { Errors = errors.ToDictionary(e => e.Key, e => e.Value.ToArray()), Overridable = overridable };
    }

    /// <summary>
    /// Writes to the entities of Eventi.SupportedEntities are recorded as events, e.g. "Anagrafica.Create".
    /// </summary>
    public void Record(HttpContext context, int company, IEntity entity, string eventType)
    {
        if (!Eventi.SupportedEntities.Contains(entity.GetType())) return;
        Save(0, new Evento
        {
            EventGuid = Guid.NewGuid(), Type = $"{entity.GetType().Name}.{eventType}", CompanyId = company.ToString(), DateTime = DateTime.Now,
            ApiVersion = Configuration.ApiVersion, ApiKey = context.Request.Headers[RestClient.ApiKeyHeaderName],
            ApplicationId = context.Request.Headers[RestClient.ApplicationIdHeaderName], Object = Clone(entity)
        });
    }
}
