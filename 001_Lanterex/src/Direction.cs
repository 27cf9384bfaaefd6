namespace Lanterex
{
    public enum Direction
    {
        Ascending,
        Descending
    }
}
