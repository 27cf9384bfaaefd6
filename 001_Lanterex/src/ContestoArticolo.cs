namespace Lanterex
{
    public enum ContestoArticolo
    {
    }
}
