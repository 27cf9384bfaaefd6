namespace Lanterex20.Entities.Features
{
    /// <summary>
    /// A feature of the program. LegacyHelpers.LicenseSupports compares Name with the name it is given.
    /// </summary>
    public interface IFeature
    {
        string Name { get; }
    }
}
