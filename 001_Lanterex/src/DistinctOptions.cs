/*
 * Pagination options carrying an optional OrderBy selector plus Skip and Take counts.
 */
namespace Lanterex
{
    public class DistinctOptions : IPaginationOptions
    {
        public OrderBy? Selector { get; set; }

        public int Skip { get; set; }

        public int Take { get; set; }
    }
}
