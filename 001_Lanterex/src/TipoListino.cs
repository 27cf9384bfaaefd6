namespace Lanterex
{
    public enum TipoListino
    {
    }
}
