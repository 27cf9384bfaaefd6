namespace Lanterex
{
    /// <summary>
    /// An entity reached through the API by its identity key.
    /// </summary>
    public interface IEntity
    {
        int Id { get; set; }
    }
}
