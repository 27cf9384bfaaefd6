namespace Lanterex
{
    public enum TipoListino
    {
        Vendita,
        Acquisto
    }
}
