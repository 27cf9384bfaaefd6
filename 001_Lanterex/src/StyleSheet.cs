namespace Lanterex
{
    public enum StyleSheet
    {
    }
}
