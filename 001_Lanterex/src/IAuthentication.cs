namespace Lanterex
{
    /// <summary>
    /// Credentials sent with a request; RestClient chooses the header by the concrete type.
    /// </summary>
    public interface IAuthentication
    {
    }
}
