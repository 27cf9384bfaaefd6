namespace Lanterex
{
    public enum PeriodoIva
    {
    }
}
