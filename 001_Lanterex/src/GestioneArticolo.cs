namespace Lanterex
{
    public enum GestioneArticolo
    {
    }
}
