namespace Lanterex
{
    public enum TipoImporto
    {
    }
}
