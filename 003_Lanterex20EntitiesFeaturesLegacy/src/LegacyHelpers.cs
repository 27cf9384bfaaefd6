using System;
using System.Collections.Generic;
using System.Linq;
using Lanterex.Admin;

namespace Lanterex20.Entities.Features.Legacy
{
    /// <summary>
    /// Maps traditional features to the attributes of the old GUI and checks them against license
    /// editions. Each extension method is a type switch on the concrete feature class, so a new
    /// feature class needs a case in each switch where it should not take the default.
    /// </summary>
    public static class LegacyHelpers
    {
        /// <summary>
        /// Restituisce il tag della funzionalità associata ad una funzionalità tradizionale
        /// </summary>
        /// <typeparam name="TFeature">Tipo della funzionalità</typeparam>
        /// <returns>Un tag</returns>
        public static FeatureTags GetTag<TFeature>() where TFeature : IFeature, new()
        {
            return new TFeature().GetTag();
        }

        /// <summary>
        /// Restituisce il tag della funzionalità associata ad una funzionalità tradizionale
        /// </summary>
        public static FeatureTags GetTag(this IFeature feature)
        {
            // A null feature matches no type pattern, so it falls to the default and yields
            // NotFound rather than throwing.
            switch (feature)
            {
                case AgentiFeature af:
                    return FeatureTags.Agenti;
                case AnagraficaFeature af:
                    return FeatureTags.Anagrafiche;
                case AreaGeograficaFeature af:
                    return FeatureTags.AreeGeografiche;
                case ArticoloFeature af:
                    return FeatureTags.Articoli;
                case AssegniFeature af:
                    return FeatureTags.Assegni;
                case BancaFeature af:
                    return FeatureTags.Banche;
                case BilancioFeature af:
                    return FeatureTags.Bilanci;
                case BilancioCeeFeature af:
                    return FeatureTags.BilancioCee;
                case CapiAreaFeature af:
                    return FeatureTags.CapiArea;
                case CategoriaAnagraficaFeature af:
                    return FeatureTags.CategorieAnagrafiche;
                case CategoriaMerceologicaFeature af:
                    return FeatureTags.CategorieMerceologiche;
                case CausaleContabileFeature af:
                    return FeatureTags.CausaliContabili;
                case CausaleDocumentoFeature af:
                    return FeatureTags.CausaliDocumento;
                case CausaleIvaFeature af:
                    return FeatureTags.CausaliIVA;
                case CausaleMagazzinoFeature af:
                    return FeatureTags.CausaliMagazzino;
                case CausalePrimaNotaFeature af:
                    return FeatureTags.CausaliPrimaNota;
                case ChiusureAnnualiFeature af:
                    return FeatureTags.ChiusureAnnuali;
                case LiquidazioneIvaFeature af:
                    return FeatureTags.ChiusuraIVA;
                case ClientiFeature af:
                    return FeatureTags.Clienti;
                case ColoriFeature af:
                    return FeatureTags.Colori;
                case DdtClientiFeature af:
                    return FeatureTags.DDTClienti;
                case DdtFornitoriFeature af:
                    return FeatureTags.DDTFornitori;
                case DistintaRiBaFeature af:
                    return FeatureTags.DistinteRiBa;
                case ElaborazioneRegistroIvaFeature af:
                    return FeatureTags.RegistriIVA_Elaborazione;
                case ElencoClientiFornitoriFeature af:
                    return FeatureTags.ElencoClientiFornitori;
                case FattureProFormaClientiFeature af:
                    return FeatureTags.FatturaProForma;
                case FattureAccompagnatorieClientiFeature af:
                    return FeatureTags.FattAccClienti;
                case FattureAccompagnatorieFornitoriFeature af:
                    return FeatureTags.FattAccFornitori;
                case FattureAccontoClientiFeature af:
                    return FeatureTags.FattAccontoClienti;
                case FattureAccontoFornitoriFeature af:
                    return FeatureTags.FatturaAccontoFornitori;
                case FattureDifferiteClientiFeature af:
                    return FeatureTags.FattDifClienti;
                case FattureDifferiteFornitoriFeature af:
                    return FeatureTags.FattDiffFornitori;
                case FattureProfessionistiClientiFeature af:
                    return FeatureTags.FattProfClienti;
                case FattureProfessionistiFornitoriFeature af:
                    return FeatureTags.FattProfFornitori;
                case FornitoriFeature af:
                    return FeatureTags.Fornitori;
                case GenerazioneFattureDaDDTFeature af:
                    return FeatureTags.FatturazioneDDT;
                case GiacenzeFeature af:
                    return FeatureTags.Giacenze;
                case GiornaleMagazzinoFeature af:
                    return FeatureTags.GiornaleMagazzino;
                case GruppoMerceologicoFeature af:
                    return FeatureTags.GruppiMerceologici;
                case ImportaFeature af:
                    return FeatureTags.Importa;
                case IndirizziFeature af:
                    return FeatureTags.Indirizzi;
                case InventarioFeature af:
                    return FeatureTags.Inventari;
                case LibroGiornaleFeature af:
                    return FeatureTags.LibroGiornale;
                case ListinoClienteFeature af:
                    return FeatureTags.ListiniClienti;
                case ListinoFornitoreFeature af:
                    return FeatureTags.ListiniFornitori;
                case MagazzinoFeature af:
                    return FeatureTags.Magazzini;
                case MarcaFeature af:
                    return FeatureTags.Marche;
                case MastrinoFeature af:
                    return FeatureTags.Mastrini;
                case ModalitaPagamentoFeature af:
                    return FeatureTags.ModalitàPagamento;
                case ModelloContabileFeature af:
                    return FeatureTags.ModelliContabili;
                case ModelliF24Feature af:
                    return FeatureTags.ModelliF24;
                case ModelliFeature af:
                    return FeatureTags.Modelli;
                case MovimentoMerceFeature af:
                    return FeatureTags.MovimentiMerce;
                case NazioneFeature af:
                    return FeatureTags.Nazioni;
                case NoteCreditoClientiFeature af:
                    return FeatureTags.NoteCreditoClienti;
                case NoteCreditoFornitoriFeature af:
                    return FeatureTags.NoteCreditoFornitori;
                case NoteDebitoClientiFeature af:
                    return FeatureTags.NoteDebitoClienti;
                case NoteDebitoFornitoriFeature af:
                    return FeatureTags.NoteDebitoFornitori;
                case OrdiniClientiFeature af:
                    return FeatureTags.OrdiniClienti;
                case OrdiniFornitoriFeature af:
                    return FeatureTags.OrdiniFornitori;
                case TerminePagamentoFeature af:
                    return FeatureTags.Pagamenti;
                case PartitaFeature af:
                    return FeatureTags.Partite;
                case ContiFeature af:
                    return FeatureTags.Conti;
                case PreferenzeFeature af:
                    return FeatureTags.Preferenze;
                case PrestazioneFeature af:
                    return FeatureTags.Prestazioni;
                case PreventiviClientiFeature af:
                    return FeatureTags.PreventiviClienti;
                case PreventiviFornitoriFeature af:
                    return FeatureTags.PreventiviFornitori;
                case PrezziAcquistoFeature af:
                    return FeatureTags.PrezziAcquisto;
                case PrezziVenditaFeature af:
                    return FeatureTags.PrezziVendita;
                case PrimaNotaFeature af:
                    return FeatureTags.PrimaNota;
                case ProduttoreFeature af:
                    return FeatureTags.Produttori;
                case RegistrazioneContabileFeature af:
                    return FeatureTags.RegistrazioniContabili;
                case RegistroIvaFeature af:
                    return FeatureTags.RegistriIva;
                case RepartiFeature af:
                    return FeatureTags.Reparti;
                case ResiClientiFeature af:
                    return FeatureTags.ResoCliente;
                case RicevuteFiscaliClientiFeature af:
                    return FeatureTags.FattRicFisClienti;
                case ScadenzaFeature af:
                    return FeatureTags.Scadenze;
                case ScontriniFeature af:
                    return FeatureTags.Scontrini;
                case SpesaFeature af:
                    return FeatureTags.Spese;
                case SpesometroFeature af:
                    return FeatureTags.Spesometro;
                case StampaFeature af:
                    return FeatureTags.Stampe;
                case StatisticheFeature af:
                    return FeatureTags.Statistiche;
                case TagliaFeature af:
                    return FeatureTags.Taglie;
                case UtentiFeature af:
                    return FeatureTags.Utenti;
                case ValutaFeature af:
                    return FeatureTags.Valute;
                case VettoriFeature af:
                    return FeatureTags.Vettori;
                // Any feature class without a case here, such as one added later, gets NotFound.
                default:
                    return FeatureTags.NotFound;
            }
        }

        /// <summary>
        /// Restituisce la cartella in cui è collocata una funzionalità nella GUI tradizionale
        /// </summary>
        /// <typeparam name="TFeature">Tipo della funzionalità</typeparam>
        /// <returns>Una cartella</returns>
        public static ApplicationFolders GetApplicationFolder<TFeature>() where TFeature : IFeature, new()
        {
            return new TFeature().GetApplicationFolder();
        }

        /// <summary>
        /// Restituisce la cartella in cui è collocata una funzionalità nella GUI tradizionale
        /// </summary>
        public static ApplicationFolders GetApplicationFolder(this IFeature feature)
        {
            // Unlike GetTag, this switch has no neutral fallback. A null feature, or a class
            // without a case here (none of those in Features), throws ArgumentOutOfRangeException.
            switch (feature)
            {
                case AnagraficaFeature af:
                    return ApplicationFolders.Tabelle;
                case AreaGeograficaFeature af:
                    return ApplicationFolders.Tabelle;
                case ArticoloFeature af:
                    return ApplicationFolders.Tabelle;
                case AssegniFeature af:
                    return ApplicationFolders.Contabilità;
                case BancaFeature af:
                    return ApplicationFolders.Contabilità;
                case BilancioFeature af:
                    return ApplicationFolders.Contabilità;
                case BilancioCeeFeature af:
                    return ApplicationFolders.Contabilità;
                case CategoriaAnagraficaFeature af:
                    return ApplicationFolders.Tabelle;
                case CategoriaMerceologicaFeature af:
                    return ApplicationFolders.Tabelle;
                case CausaleContabileFeature af:
                    return ApplicationFolders.Tabelle;
                case CausaleDocumentoFeature af:
                    return ApplicationFolders.Tabelle;
                case CausaleIvaFeature af:
                    return ApplicationFolders.Tabelle;
                case CausaleMagazzinoFeature af:
                    return ApplicationFolders.Tabelle;
                case CausalePrimaNotaFeature af:
                    return ApplicationFolders.Contabilità;
                case ChiusureAnnualiFeature af:
                    return ApplicationFolders.Contabilità;
                case LiquidazioneIvaFeature af:
                    return ApplicationFolders.Contabilità;
                case ColoriFeature af:
                    return ApplicationFolders.Tabelle;
                case DdtClientiFeature af:
                    return ApplicationFolders.Vendite;
                case DdtFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case DistintaRiBaFeature af:
                    return ApplicationFolders.Contabilità;
                case ElaborazioneRegistroIvaFeature af:
                    return ApplicationFolders.Contabilità;
                case ElencoClientiFornitoriFeature af:
                    return ApplicationFolders.Contabilità;
                case FattureProFormaClientiFeature af:
                    return ApplicationFolders.Vendite;
                case FattureAccompagnatorieClientiFeature af:
                    return ApplicationFolders.Vendite;
                case FattureAccompagnatorieFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case FattureAccontoClientiFeature af:
                    return ApplicationFolders.Vendite;
                case FattureAccontoFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case FattureDifferiteClientiFeature af:
                    return ApplicationFolders.Vendite;
                case FattureDifferiteFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case FattureProfessionistiClientiFeature af:
                    return ApplicationFolders.Vendite;
                case FattureProfessionistiFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case GenerazioneFattureDaDDTFeature af:
                    return ApplicationFolders.Vendite;
                case GiacenzeFeature af:
                    return ApplicationFolders.Magazzino;
                case GiornaleMagazzinoFeature af:
                    return ApplicationFolders.Magazzino;
                case GruppoMerceologicoFeature af:
                    return ApplicationFolders.Tabelle;
                case ImportaFeature af:
                    return ApplicationFolders.Servizi;
                case InventarioFeature af:
                    return ApplicationFolders.Magazzino;
                case LibroGiornaleFeature af:
                    return ApplicationFolders.Contabilità;
                case ListinoClienteFeature af:
                    return ApplicationFolders.Vendite;
                case ListinoFornitoreFeature af:
                    return ApplicationFolders.Acquisti;
                case MagazzinoFeature af:
                    return ApplicationFolders.Tabelle;
                case MarcaFeature af:
                    return ApplicationFolders.Tabelle;
                case MastrinoFeature af:
                    return ApplicationFolders.Contabilità;
                case ModalitaPagamentoFeature af:
                    return ApplicationFolders.Tabelle;
                case ModelloContabileFeature af:
                    return ApplicationFolders.Tabelle;
                case ModelliF24Feature af:
                    return ApplicationFolders.Contabilità;
                case ModelliFeature af:
                    return ApplicationFolders.Tabelle;
                case MovimentoMerceFeature af:
                    return ApplicationFolders.Magazzino;
                case NazioneFeature af:
                    return ApplicationFolders.Tabelle;
                case NoteCreditoClientiFeature af:
                    return ApplicationFolders.Vendite;
                case NoteCreditoFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case NoteDebitoClientiFeature af:
                    return ApplicationFolders.Vendite;
                case NoteDebitoFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case OrdiniClientiFeature af:
                    return ApplicationFolders.Vendite;
                case OrdiniFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case TerminePagamentoFeature af:
                    return ApplicationFolders.Tabelle;
                case PartitaFeature af:
                    return ApplicationFolders.Contabilità;
                case ContiFeature af:
                    return ApplicationFolders.Contabilità;
                case PreferenzeFeature af:
                    return ApplicationFolders.Servizi;
                case PrestazioneFeature af:
                    return ApplicationFolders.Tabelle;
                case PreventiviClientiFeature af:
                    return ApplicationFolders.Vendite;
                case PreventiviFornitoriFeature af:
                    return ApplicationFolders.Acquisti;
                case PrezziAcquistoFeature af:
                    return ApplicationFolders.Acquisti;
                case PrezziVenditaFeature af:
                    return ApplicationFolders.Vendite;
                case PrimaNotaFeature af:
                    return ApplicationFolders.Contabilità;
                case ProduttoreFeature af:
                    return ApplicationFolders.Tabelle;
                case RegistrazioneContabileFeature af:
                    return ApplicationFolders.Contabilità;
                case RegistroIvaFeature af:
                    return ApplicationFolders.Tabelle;
                case RepartiFeature af:
                    return ApplicationFolders.Tabelle;
                case ResiClientiFeature af:
                    return ApplicationFolders.Vendite;
                case RicevuteFiscaliClientiFeature af:
                    return ApplicationFolders.Vendite;
                case ScadenzaFeature af:
                    return ApplicationFolders.Contabilità;
                case ScontriniFeature af:
                    return ApplicationFolders.Vendite;
                case SpesaFeature af:
                    return ApplicationFolders.Tabelle;
                case SpesometroFeature af:
                    return ApplicationFolders.Contabilità;
                case StampaFeature af:
                    return ApplicationFolders.Servizi;
                case StatisticheFeature af:
                    return ApplicationFolders.Servizi;
                case TagliaFeature af:
                    return ApplicationFolders.Tabelle;
                case UtentiFeature af:
                    return ApplicationFolders.Servizi;
                case ValutaFeature af:
                    return ApplicationFolders.Tabelle;
                default:
                    throw new ArgumentOutOfRangeException();
            }
        }

        /// <summary>
        /// Restituisce il livello delle funzionalità nella GUI tradizionale
        /// </summary>
        public static UserLevels GetUserLevel(this IFeature feature)
        {
            // Only the users feature is restricted to administrators. Null also falls to the
            // default and gets User.
            switch (feature)
            {
                case UtentiFeature af:
                    return UserLevels.Admin;
                default:
                    return UserLevels.User;
            }
        }

        /// <summary>
        /// Restituisce l'immagine che rappresenta la funzionalità nella GUI tradizionale
        /// </summary>
        public static int GetImageIndex(this IFeature feature)
        {
            // Five features have their own image index. All others, and null, share index 8.
            switch (feature)
            {
                case PreferenzeFeature af:
                    return 39;
                case ScadenzaFeature af:
                    return 38;
                case UtentiFeature af:
                    return 37;
                case StampaFeature af:
                    return 36;
                case StatisticheFeature af:
                    return 35;
                default:
                    return 8;
            }
        }

        /// <summary>
        /// Restituisce la modalità di numerazione della funzionalità nella GUI tradizionale
        /// </summary>
        public static int GetFrequencyMode(this IFeature feature)
        {
            // Returns 1 for the thirteen lookup-table features listed here and 0 for all others. A
            // new lookup table that should share the mode of these needs its own case.
            switch (feature)
            {
                case AreaGeograficaFeature af:
                    return 1;
                case CausaleDocumentoFeature af:
                    return 1;
                case CategoriaAnagraficaFeature af:
                    return 1;
                case NazioneFeature af:
                    return 1;
                case ModalitaPagamentoFeature af:
                    return 1;
                case ValutaFeature af:
                    return 1;
                case RepartiFeature af:
                    return 1;
                case CategoriaMerceologicaFeature af:
                    return 1;
                case GruppoMerceologicoFeature af:
                    return 1;
                case MarcaFeature af:
                    return 1;
                case ModelliFeature af:
                    return 1;
                case CausaleMagazzinoFeature af:
                    return 1;
                case ModelloContabileFeature af:
                    return 1;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Restituisce la shortcut di movimentazione rapida associata alla funzionalità, nella GUI tradizionale
        /// </summary>
        public static int GetShortcut(this IFeature feature)
        {
            // Supplier-side and a few accounting features use values in the 196xxx range, while
            // customer-side ones use the 131xxx range. 0 is returned for features without a quick
            // shortcut.
            switch (feature)
            {
                case AnagraficaFeature af:
                    return 131143;
                case ArticoloFeature af:
                    return 131156;
                case OrdiniClientiFeature af:
                    return 131120;
                case PreventiviClientiFeature af:
                    return 131141;
                case DdtClientiFeature af:
                    return 131140;
                case FattureAccompagnatorieClientiFeature af:
                    return 131137;
                case FattureDifferiteClientiFeature af:
                    return 131142;
                case FattureProFormaClientiFeature af:
                    return 131152;
                case NoteCreditoClientiFeature af:
                    return 131150;
                case RicevuteFiscaliClientiFeature af:
                    return 131145;
                case ListinoClienteFeature af:
                    return 131148;
                case DdtFornitoriFeature af:
                    return 196676;
                case FattureAccompagnatorieFornitoriFeature af:
                    return 196673;
                case FattureDifferiteFornitoriFeature af:
                    return 196678;
                case NoteCreditoFornitoriFeature af:
                    return 196686;
                case OrdiniFornitoriFeature af:
                    return 196687;
                case ListinoFornitoreFeature af:
                    return 196684;
                case ScadenzaFeature af:
                    return 131155;
                case RegistrazioneContabileFeature af:
                    return 131154;
                case MastrinoFeature af:
                    return 131149;
                case PrimaNotaFeature af:
                    return 196688;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Questa property restituisce tutte le funzionalità tradizionali disponibili. Il metodo
        /// si occupa di istanziare in automatico ogni funzionalità ad ogni chiamata; è necessario,
        /// quindi, mantenere un riferimento al risultato in un variabile locale per evitare
        /// inutili istanziazioni.
        /// </summary>
        public static List<IFeature> Features
        {
            // A new list with new instances is built on every read, so callers may modify the
            // result without affecting other callers. It also means repeated reads inside a loop
            // allocate about eighty objects each time.
            get
            {
                return new List<IFeature>
                {
                    new AnagraficaFeature(),
                    new AreaGeograficaFeature(),
                    new ArticoloFeature(),
                    new AssegniFeature(),
                    new BancaFeature(),
                    new BilancioFeature(),
                    new BilancioCeeFeature(),
                    new CategoriaAnagraficaFeature(),
                    new CategoriaMerceologicaFeature(),
                    new CausaleContabileFeature(),
                    new CausaleDocumentoFeature(),
                    new CausaleIvaFeature(),
                    new CausaleMagazzinoFeature(),
                    new CausalePrimaNotaFeature(),
                    new ChiusureAnnualiFeature(),
                    new LiquidazioneIvaFeature(),
                    new ColoriFeature(),
                    new DdtClientiFeature(),
                    new DdtFornitoriFeature(),
                    new DistintaRiBaFeature(),
                    new ElaborazioneRegistroIvaFeature(),
                    new ElencoClientiFornitoriFeature(),
                    new FattureAccompagnatorieClientiFeature(),
                    new FattureAccompagnatorieFornitoriFeature(),
                    new FattureAccontoClientiFeature(),
                    new FattureAccontoFornitoriFeature(),
                    new FattureDifferiteClientiFeature(),
                    new FattureDifferiteFornitoriFeature(),
                    new FattureProFormaClientiFeature(),
                    new FattureProfessionistiClientiFeature(),
                    new FattureProfessionistiFornitoriFeature(),
                    new GenerazioneFattureDaDDTFeature(),
                    new GiacenzeFeature(),
                    new GiornaleMagazzinoFeature(),
                    new GruppoMerceologicoFeature(),
                    new ImportaFeature(),
                    new InventarioFeature(),
                    new LibroGiornaleFeature(),
                    new ListinoClienteFeature(),
                    new ListinoFornitoreFeature(),
                    new MagazzinoFeature(),
                    new MarcaFeature(),
                    new MastrinoFeature(),
                    new ModalitaPagamentoFeature(),
                    new ModelloContabileFeature(),
                    new ModelliF24Feature(),
                    new ModelliFeature(),
                    new MovimentoMerceFeature(),
                    new NazioneFeature(),
                    new NoteCreditoClientiFeature(),
                    new NoteCreditoFornitoriFeature(),
                    new NoteDebitoClientiFeature(),
                    new NoteDebitoFornitoriFeature(),
                    new OrdiniFornitoriFeature(),
                    new OrdiniClientiFeature(),
                    new TerminePagamentoFeature(),
                    new PartitaFeature(),
                    new ContiFeature(),
                    new PreferenzeFeature(),
                    new PrestazioneFeature(),
                    new PreventiviClientiFeature(),
                    new PreventiviFornitoriFeature(),
                    new PrezziAcquistoFeature(),
                    new PrezziVenditaFeature(),
                    new PrimaNotaFeature(),
                    new ProduttoreFeature(),
                    new RegistrazioneContabileFeature(),
                    new RegistroIvaFeature(),
                    new RepartiFeature(),
                    new ResiClientiFeature(),
                    new RicevuteFiscaliClientiFeature(),
                    new ScadenzaFeature(),
                    new ScontriniFeature(),
                    new SpesaFeature(),
                    new StampaFeature(),
                    new StatisticheFeature(),
                    new TagliaFeature(),
                    new UtentiFeature(),
                    new ValutaFeature(),
                };
            }
        }

        /// <summary>
        /// Restituisce True se una data chiave di licenza licenza supporta una data funzionalità della
        /// GUI tradizionale, identificata dal suo nome
        /// </summary>
        public static bool LicenseSupports(string licenseKey, string featureName)
        {
            // Named local only to label the second argument passed to GetLicense.
            var keepTrace = false;
            var license = LicenzaUtils.GetLicense(licenseKey, keepTrace);

            List<IFeature> features;
            // Looks only in ProductUtils.ProductFeatures, not in the legacy table, and compares
            // names with an exact, case-sensitive string equality. An edition missing from
            // ProductFeatures therefore always yields false.
            return ProductUtils.ProductFeatures.TryGetValue(license.ProductName, out features) && features.Any(x => x.Name == featureName);
        }

        /// <summary>
        /// Restituisce True se una data chiave di licenza licenza supporta una data funzionalità della
        /// GUI tradizionale, identificata dal suo tag
        /// </summary>
        public static bool LicenseSupports(string licenseKey, FeatureTags tag)
        {
            var keepTrace = false;
            var license = LicenzaUtils.GetLicense(licenseKey, keepTrace);

            List<IFeature> features;
            // Current edition mapping is checked first. If it lacks the tag, the legacy table
            // below is still consulted, so a tag is supported when either source lists it.
            if (ProductUtils.ProductFeatures.TryGetValue(license.ProductName, out features))
            {
                // Maps every feature to its tag before comparing, so features whose classes have
                // no GetTag case count as NotFound.
                if (features.Select(x => x.GetTag()).Contains(tag))
                    return true;
            }

            // Reached both when the edition has no current mapping and when its current mapping
            // lacks the tag.
            if (LegacyProductFeatures.TryGetValue(license.ProductName, out features))
            {
                return features.Select(x => x.GetTag()).Contains(tag);
            }

            // Edition present in neither table.
            return false;
        }

        /// <summary>
        /// Built once, when the type is initialized. Every list is the edition's own features plus
        /// the common ones, for example Fatturazione has 14 + 5 = 19 entries and Contabilita has 3
        /// + 5 = 8. The keys must be distinct, or the dictionary initializer throws during type
        /// initialization and the whole class becomes unusable.
        /// </summary>
        private static readonly Dictionary<string, List<IFeature>> LegacyProductFeatures =
            new Dictionary<string, List<IFeature>>
            {
                {ProductUtils.FatturazioneProduct, BuildLegacyFatturazioneFeatures().Concat(BuildLegacyCommonFeatures()).ToList()},
                {ProductUtils.ContabilitaProduct, BuildLegacyContabilitaFeatures().Concat(BuildLegacyCommonFeatures()).ToList()},
                {ProductUtils.PiccolaImpresaProduct, BuildLegacyPiccolaImpresaFeatures().Concat(BuildLegacyCommonFeatures()).ToList()},
                {ProductUtils.ImpresaPlusProduct, BuildLegacyImpresaPlusFeatures().Concat(BuildLegacyCommonFeatures()).ToList()},
                {ProductUtils.ProfessionalProduct, BuildLegacyProfessionalFeatures().Concat(BuildLegacyCommonFeatures()).ToList()},
            };

        /// <summary>
        /// Features that every legacy edition includes. They are appended to each edition's list in
        /// the dictionary above, not inside the Build methods, so the nested Build calls do not
        /// repeat them.
        /// </summary>
        private static List<IFeature> BuildLegacyCommonFeatures()
        {
            return new List<IFeature>
            {
                new RepartiFeature(),
                new UtentiFeature(),
                new ModelliFeature(),
                new StatisticheFeature(),
                new AssegniFeature(),
            };
        }

        /// <summary>
        /// Customer-side documents of the invoicing edition. It also forms the base of
        /// PiccolaImpresa and, through it, of ImpresaPlus and Professional.
        /// </summary>
        private static List<IFeature> BuildLegacyFatturazioneFeatures()
        {
            return new List<IFeature>
            {
                new DdtClientiFeature(),
                new FattureAccompagnatorieClientiFeature(),
                new FattureAccontoClientiFeature(),
                new FattureDifferiteClientiFeature(),
                new FattureProfessionistiClientiFeature(),
                new RicevuteFiscaliClientiFeature(),
                new FattureProFormaClientiFeature(),
                new NoteCreditoClientiFeature(),
                new NoteDebitoClientiFeature(),
                new OrdiniClientiFeature(),
                new PreventiviClientiFeature(),
                new PrezziVenditaFeature(),
                new ResiClientiFeature(),
                new ChiusureAnnualiFeature()
            };
        }

        /// <summary>
        /// Accounting-only additions. ChiusureAnnualiFeature also appears in the invoicing list, so
        /// Professional, which combines both, holds it twice. This is harmless for the Contains
        /// checks.
        /// </summary>
        private static List<IFeature> BuildLegacyContabilitaFeatures()
        {
            return new List<IFeature>
            {
                new SpesometroFeature(),
                new ModelliF24Feature(),
                new ChiusureAnnualiFeature(),
            };
        }

        /// <summary>
        /// Invoicing plus stock levels: 1 + 14 = 15 features before the common ones are added.
        /// </summary>
        private static List<IFeature> BuildLegacyPiccolaImpresaFeatures()
        {
            return new List<IFeature>
            {
                new GiacenzeFeature(),
            }.Concat(BuildLegacyFatturazioneFeatures()).ToList();
        }

        /// <summary>
        /// Supplier-side documents on top of PiccolaImpresa: 10 + 15 = 25 features, or 30 with the
        /// common ones.
        /// </summary>
        private static List<IFeature> BuildLegacyImpresaPlusFeatures()
        {
            return new List<IFeature>
            {
                new DdtFornitoriFeature(),
                new FattureAccompagnatorieFornitoriFeature(),
                new FattureAccontoFornitoriFeature(),
                new FattureDifferiteFornitoriFeature(),
                new FattureProfessionistiFornitoriFeature(),
                new NoteDebitoFornitoriFeature(),
                new NoteCreditoFornitoriFeature(),
                new OrdiniFornitoriFeature(),
                new PreventiviFornitoriFeature(),
                new PrezziAcquistoFeature(),
            }.Concat(BuildLegacyPiccolaImpresaFeatures()).ToList();
        }

        /// <summary>
        /// Accounting plus ImpresaPlus: 3 + 25 = 28 entries, or 33 with the common ones, one of
        /// them duplicated. Changing any lower edition's list also changes this one.
        /// </summary>
        private static List<IFeature> BuildLegacyProfessionalFeatures()
        {
            return BuildLegacyContabilitaFeatures().Concat(BuildLegacyImpresaPlusFeatures()).ToList();
        }
    }
}
