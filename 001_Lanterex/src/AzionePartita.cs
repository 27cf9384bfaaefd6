namespace Lanterex
{
    public enum AzionePartita
    {
    }
}
