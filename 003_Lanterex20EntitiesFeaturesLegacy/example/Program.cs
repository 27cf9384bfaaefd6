using System;
using Lanterex20.Entities.Features;
using Lanterex20.Entities.Features.Legacy;

namespace Lanterex20.Entities.Features.Legacy.Example
{
    /// <summary>
    /// Prints how a few features appear in the traditional GUI and whether the licence key given
    /// as first argument supports them.
    /// </summary>
    public static class Program
    {
        public static void Main(string[] args)
        {
            var licenseKey = args.Length > 0 ? args[0] : "";
            Console.WriteLine($"{LegacyHelpers.Features.Count} features; licence key '{licenseKey}'");
            IFeature[] features = { new ArticoloFeature(), new DdtFornitoriFeature(), new ScadenzaFeature(), new UtentiFeature() };
            foreach (var feature in features)
            {
                Console.WriteLine($"{feature.Name}: tag {feature.GetTag()}, folder {feature.GetApplicationFolder()}, " +
                    $"user level {feature.GetUserLevel()}, image {feature.GetImageIndex()}, shortcut {feature.GetShortcut()}, " +
                    $"licensed (by tag) {LegacyHelpers.LicenseSupports(licenseKey, feature.GetTag())}, " +
                    $"licensed (by name) {LegacyHelpers.LicenseSupports(licenseKey, feature.Name)}");
            }
        }
    }
}
