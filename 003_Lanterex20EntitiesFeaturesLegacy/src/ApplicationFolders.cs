/*
 * Lists the six folders GetApplicationFolder returns; default(ApplicationFolders) is Contabilità.
 */
namespace Lanterex20.Entities.Features.Legacy
{
    public enum ApplicationFolders
    {
        Contabilità,
        Magazzino,
        Vendite,
        Acquisti,
        Tabelle,
        Servizi
    }
}
