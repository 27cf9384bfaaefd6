namespace Lanterex
{
    public enum TipologiaRisorsaFinanziaria
    {
        CartaCredito
    }
}
