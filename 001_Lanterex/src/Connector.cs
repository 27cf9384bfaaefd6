namespace Lanterex
{
    public enum Connector
    {
        None,
        And,
        Or
    }
}
