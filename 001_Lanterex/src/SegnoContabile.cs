namespace Lanterex
{
    public enum SegnoContabile
    {
    }
}
