namespace Lanterex
{
    public enum DecorrenzaPrimaRata
    {
        DataDocumento,
        DataIndicata,
        FineMese
    }
}
