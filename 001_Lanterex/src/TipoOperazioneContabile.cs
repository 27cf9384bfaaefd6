namespace Lanterex
{
    public enum TipoOperazioneContabile
    {
    }
}
