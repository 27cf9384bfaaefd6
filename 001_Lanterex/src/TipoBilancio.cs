namespace Lanterex
{
    public enum TipoBilancio
    {
    }
}
