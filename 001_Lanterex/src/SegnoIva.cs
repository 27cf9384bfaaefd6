namespace Lanterex
{
    public enum SegnoIva
    {
    }
}
