namespace Lanterex
{
    public enum TipoRegistrazioneContabile
    {
    }
}
