namespace Lanterex
{
    public enum Operator
    {
        EqualTo,
        NotEqualTo,
        LessThan,
        GreaterThan,
        LessThanOrEqualTo,
        GreaterThanOrEqualTo,
        Contains,
        DoesNotContain,
        StartsWith,
        EndsWith
    }
}
