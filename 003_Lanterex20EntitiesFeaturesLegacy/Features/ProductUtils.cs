using System.Collections.Generic;

namespace Lanterex20.Entities.Features
{
    /// <summary>
    /// Editions a licence names in its ProductName, and the features of each current edition.
    /// </summary>
    public static class ProductUtils
    {
        public const string FatturazioneProduct = "Fatturazione";
        public const string ContabilitaProduct = "Contabilita";
        public const string PiccolaImpresaProduct = "PiccolaImpresa";
        public const string ImpresaPlusProduct = "ImpresaPlus";
        public const string ProfessionalProduct = "Professional";

        /// <summary>
        /// Features of the current editions, keyed by edition name. No edition's current list is
        /// known here, so it starts empty; LicenseSupports by tag then falls back to the legacy lists.
        /// </summary>
        public static readonly Dictionary<string, List<IFeature>> ProductFeatures = new Dictionary<string, List<IFeature>>();
    }
}
