namespace Lanterex
{
    public enum StyleSheet
    {
        Standard
    }
}
