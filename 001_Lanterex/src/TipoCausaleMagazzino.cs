namespace Lanterex
{
    public enum TipoCausaleMagazzino
    {
        Vendita
    }
}
