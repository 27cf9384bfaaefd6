namespace Lanterex
{
    public interface IPaginationOptions
    {
        int Skip { get; set; }

        int Take { get; set; }
    }
}
