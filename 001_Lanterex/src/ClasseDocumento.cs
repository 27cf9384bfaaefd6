namespace Lanterex
{
    /// <summary>
    /// Tells documents of customers from those of suppliers (clienti o fornitori).
    /// </summary>
    public enum ClasseDocumento
    {
        Clienti,
        Fornitori
    }
}
