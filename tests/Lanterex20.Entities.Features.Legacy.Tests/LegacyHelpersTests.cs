/*
 * These tests check the static LegacyHelpers class against every IFeature class in the feature
 * assembly, which is found by reflection and built once through each class's parameterless
 * constructor. They cover the per-feature lookups: tag, application folder, user level, image
 * index, frequency mode and shortcut. For the lookups with a default, the tests list only the
 * features that differ from it. They also check that the Features list is rebuilt on each read,
 * that LicenseSupports refuses the sample keys, and that the private per-edition table holds the
 * expected tags.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Lanterex20.Entities.Features;
using Lanterex20.Entities.Features.Legacy;
using Xunit;

namespace Lanterex20.Entities.Features.Legacy.Tests
{
    public class LegacyHelpersTests
    {
        // Every feature class, each once.
        private static readonly IFeature[] All = typeof(IFeature).Assembly.GetTypes()
            .Where(t => t.IsClass && typeof(IFeature).IsAssignableFrom(t))
            .Select(t => (IFeature)Activator.CreateInstance(t)).ToArray();

        // "Name=value" of each feature whose answer differs from the fallback, sorted.
        private static string NonDefault(Func<IFeature, object> answer, object fallback) =>
            string.Join(" ", All.Where(f => !answer(f).Equals(fallback)).Select(f => $"{f.Name}={answer(f)}").OrderBy(s => s, StringComparer.Ordinal));

        /// <summary>
        /// Tags map one-to-one onto feature classes, and a null feature still gets a tag instead of
        /// throwing.
        /// </summary>
        [Fact]
        public void GetTag_GivesEachFeatureItsOwnTag_AndNotFoundForNull()
        {
            Assert.Equal(FeatureTags.ChiusuraIVA, LegacyHelpers.GetTag<LiquidazioneIvaFeature>());
            Assert.Equal(FeatureTags.ResoCliente, new ResiClientiFeature().GetTag());
            Assert.Equal(FeatureTags.NotFound, ((IFeature)null).GetTag());
            // If a feature class is added or removed, this count and the tag set below must change
            // together.
            Assert.Equal(86, All.Length);
            // Sorting both sides makes this a set comparison: each non-NotFound enum value belongs
            // to exactly one class, and no class returns NotFound.
            Assert.Equal(Enum.GetValues<FeatureTags>().Where(t => t != FeatureTags.NotFound).OrderBy(t => t), All.Select(f => f.GetTag()).OrderBy(t => t));
        }

        [Fact]
        public void GetApplicationFolder_GivesTheFolder_AndThrowsForAFeatureWithout()
        {
            Assert.Equal(ApplicationFolders.Acquisti, LegacyHelpers.GetApplicationFolder<DdtFornitoriFeature>());
            Assert.Equal(ApplicationFolders.Tabelle, new RegistroIvaFeature().GetApplicationFolder());
            // Unlike GetTag, a null feature throws here instead of getting a fallback value.
            Assert.Throws<ArgumentOutOfRangeException>(() => ((IFeature)null).GetApplicationFolder());
            // The Where is lazy, so each feature is probed only when the join below runs; any
            // exception other than ArgumentOutOfRangeException escapes and fails the test.
            var without = All.Where(f => { try { f.GetApplicationFolder(); return false; } catch (ArgumentOutOfRangeException) { return true; } });
            Assert.Equal("AgentiFeature CapiAreaFeature ClientiFeature FornitoriFeature IndirizziFeature VettoriFeature",
                string.Join(" ", without.Select(f => f.Name).OrderBy(s => s, StringComparer.Ordinal)));
            // The features of the Features list have a folder each.
            Assert.Equal(new[] { ApplicationFolders.Tabelle, ApplicationFolders.Contabilità, ApplicationFolders.Vendite },
                LegacyHelpers.Features.Where(f => f is ColoriFeature || f is ElencoClientiFornitoriFeature || f is ScontriniFeature).Select(f => f.GetApplicationFolder()));
        }

        [Fact]
        public void UserLevelImageFrequencyModeShortcut_DifferFromTheDefaultOnlyForTheirCases()
        {
            Assert.Equal(UserLevels.User, ((IFeature)null).GetUserLevel());
            // NonDefault compares with object.Equals, so the fallback must be boxed as the same
            // type the lookup returns, or every feature would be listed.
            Assert.Equal("UtentiFeature=Admin", NonDefault(f => f.GetUserLevel(), UserLevels.User));
            // Only five features have an image index other than 8, and only UtentiFeature raises
            // the user level above User.
            Assert.Equal("PreferenzeFeature=39 ScadenzaFeature=38 StampaFeature=36 StatisticheFeature=35 UtentiFeature=37", NonDefault(f => f.GetImageIndex(), 8));
            Assert.Equal("AreaGeograficaFeature=1 CategoriaAnagraficaFeature=1 CategoriaMerceologicaFeature=1 CausaleDocumentoFeature=1 CausaleMagazzinoFeature=1 GruppoMerceologicoFeature=1 " +
                "MarcaFeature=1 ModalitaPagamentoFeature=1 ModelliFeature=1 ModelloContabileFeature=1 NazioneFeature=1 RepartiFeature=1 ValutaFeature=1", NonDefault(f => f.GetFrequencyMode(), 0));
            // These shortcut values are the raw numbers the lookup returns; features not listed
            // return 0.
            Assert.Equal("AnagraficaFeature=131143 ArticoloFeature=131156 DdtClientiFeature=131140 DdtFornitoriFeature=196676 FattureAccompagnatorieClientiFeature=131137 " +
                "FattureAccompagnatorieFornitoriFeature=196673 FattureDifferiteClientiFeature=131142 FattureDifferiteFornitoriFeature=196678 FattureProFormaClientiFeature=131152 " +
                "ListinoClienteFeature=131148 ListinoFornitoreFeature=196684 MastrinoFeature=131149 NoteCreditoClientiFeature=131150 NoteCreditoFornitoriFeature=196686 " +
                "OrdiniClientiFeature=131120 OrdiniFornitoriFeature=196687 PreventiviClientiFeature=131141 PrimaNotaFeature=196688 RegistrazioneContabileFeature=131154 " +
                "RicevuteFiscaliClientiFeature=131145 ScadenzaFeature=131155", NonDefault(f => f.GetShortcut(), 0));
        }

        [Fact]
        public void Features_IsANewListOfNewInstancesAtEachRead()
        {
            var first = LegacyHelpers.Features;
            var second = LegacyHelpers.Features;
            // The list has 79 distinct types against the 86 classes counted above, so seven
            // feature classes are left out of it.
            Assert.Equal(79, first.Select(f => f.GetType()).Distinct().Count());
            Assert.Equal(first.Select(f => f.GetType()), second.Select(f => f.GetType()));
            // Pairing the two reads shows that each read builds new instances instead of sharing
            // cached ones.
            Assert.All(first.Zip(second), p => Assert.NotSame(p.First, p.Second));
            // Clearing the returned list must not change later reads, which shows the caller gets
            // its own copy.
            first.Clear();
            Assert.Equal(79, LegacyHelpers.Features.Count);
        }

        [Fact]
        public void LicenseSupports_RefusesEveryKey_ByTagAndByName()
        {
            // Empty and null keys are included to check that they are refused without throwing.
            foreach (var key in new[] { "ABCD-1234", "", null })
            {
                Assert.DoesNotContain(Enum.GetValues<FeatureTags>(), t => LegacyHelpers.LicenseSupports(key, t));
                Assert.DoesNotContain(All, f => LegacyHelpers.LicenseSupports(key, f.Name));
            }
        }

        // The legacy lists that LicenseSupports by tag falls back to: one per edition name, each
        // with its own features and the five common ones (Professional holds ChiusureAnnuali twice).
        [Theory]
        [InlineData(ProductUtils.FatturazioneProduct, 19, FeatureTags.FattDifClienti, FeatureTags.Giacenze)]
        [InlineData(ProductUtils.ContabilitaProduct, 8, FeatureTags.ModelliF24, FeatureTags.DDTClienti)]
        [InlineData(ProductUtils.PiccolaImpresaProduct, 20, FeatureTags.Giacenze, FeatureTags.DDTFornitori)]
        [InlineData(ProductUtils.ImpresaPlusProduct, 30, FeatureTags.PrezziAcquisto, FeatureTags.Spesometro)]
        [InlineData(ProductUtils.ProfessionalProduct, 33, FeatureTags.Spesometro, FeatureTags.Magazzini)]
        public void LegacyEditionLists_HoldTheirFeatures(string edition, int count, FeatureTags has, FeatureTags lacks)
        {
            // The table is private, so it is read by field name through reflection; renaming it
            // makes GetField return null and the test fail with a NullReferenceException.
            var table = (Dictionary<string, List<IFeature>>)typeof(LegacyHelpers)
                .GetField("LegacyProductFeatures", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            // The indexer throws KeyNotFoundException if an edition name has no entry.
            var tags = table[edition].Select(f => f.GetTag()).ToList();
            // The count is taken over the list with duplicates kept, so a feature listed twice
            // counts twice.
            Assert.Equal(count, tags.Count);
            Assert.Contains(has, tags);
            // Utenti is one of the five common features that every edition holds.
            Assert.Contains(FeatureTags.Utenti, tags);
            Assert.DoesNotContain(lacks, tags);
            Assert.DoesNotContain(FeatureTags.NotFound, tags);
        }
    }
}
