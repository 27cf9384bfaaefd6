namespace Lanterex20.Data.Core
{
    /// <summary>
    /// Where a server-based provider connects; the database itself is DataProviderBase.Database.
    /// A Port of 0 leaves the server's default port.
    /// </summary>
    public class ConnectionOptions
    {
        public string Host { get; set; }
        public int Port { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
    }
}
