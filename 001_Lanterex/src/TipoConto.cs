namespace Lanterex
{
    public enum TipoConto
    {
    }
}
