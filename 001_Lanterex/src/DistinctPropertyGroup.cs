/*
 * Tree node made of a key and its child groups, which start as an empty list.
 */
using System.Collections.Generic;

namespace Lanterex;

public class DistinctPropertyGroup
{
    public object Key { get; set; }
    public List<DistinctPropertyGroup> Items { get; set; } = new List<DistinctPropertyGroup>();
}
