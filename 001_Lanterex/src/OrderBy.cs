/*
 * Immutable sort key pairing a property name with a direction, ascending unless another is passed.
 */
namespace Lanterex
{
    public class OrderBy
    {
        public OrderBy(string propertyName, Direction direction = Direction.Ascending)
        {
            PropertyName = propertyName;
            Direction = direction;
        }

        public string PropertyName { get; }

        public Direction Direction { get; }
    }
}
