namespace Lanterex
{
    public enum ExecutionMode
    {
        Local,
        Test,
        Production
    }
}
