namespace Lanterex
{
    public enum LiquidazioneIva
    {
    }
}
