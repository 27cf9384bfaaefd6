namespace Lanterex
{
    public enum CalcoloPrimaRata
    {
        IvaInclusa,
        SoloIva,
        SpeseIncluse
    }
}
