namespace Lanterex20.Data.Core
{
    /// <summary>
    /// The tables a provider serves, one value a table, named as the table; Clienti serves the
    /// Anagrafiche. Aziende and Licenze are config tables; the others belong to the active company.
    /// </summary>
    public enum DataKeys
    {
        Anagrafiche,
        Clienti,
        Articoli,
        Listini,
        ListiniArticoli,
        ZoneGeografiche,
        Cancellazioni,
        Accessi,
        Aziende,
        Licenze,
    }
}
