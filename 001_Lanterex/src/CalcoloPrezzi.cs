namespace Lanterex
{
    public enum CalcoloPrezzi
    {
        CostoMedioPerArticolo,
        CostoMedioPerListino,
        CostoUltimoPerArticolo,
        CostoUltimoPerListino
    }
}
