/*
 * Maps each legacy feature object to its settings in the traditional GUI and tells whether a
 * license key's product includes a given feature. Each per-feature lookup is a switch that matches
 * the object's runtime type with type patterns, tried top to bottom. The generic overloads only
 * create an instance so that those switches can run on it. The LicenseSupports overloads turn the
 * key into a license through LicenzaUtils.GetLicense and look its ProductName up in
 * ProductUtils.ProductFeatures. The tag overload also falls back on LegacyProductFeatures, a table
 * built once from private builder methods that nest product lists inside each other.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Lanterex.Admin;

namespace Lanterex20.Entities.Features.Legacy
{
    /// <summary>
    /// All members are static, and the per-feature lookups are extension methods on IFeature. They
    /// can therefore be invoked on a null reference without an immediate NullReferenceException,
    /// and null then falls to each switch's default branch.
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
            // The new() constraint lets this build a throwaway TFeature only to run the
            // runtime-type switch on it. The instance is discarded, so TFeature's constructor runs
            // on every call and any side effect it has is repeated each time.
            return new TFeature().GetTag();
        }

        /// <summary>
        /// Restituisce il tag della funzionalità associata ad una funzionalità tradizionale
        /// </summary>
        public static FeatureTags GetTag(this IFeature feature)
        {
            // Type patterns match the runtime type, so an instance of a subclass of a listed class
            // gets that class's tag; if one listed class derived from another, whichever case
            // comes first would win. Example: a ScontriniFeature instance fails every earlier case
            // and stops at its own, returning FeatureTags.Scontrini. A null feature matches no
            // type pattern and returns NotFound.
            switch (feature)
            {
                // AgentiFeature, CapiAreaFeature, ClientiFeature, FornitoriFeature,
                // IndirizziFeature and VettoriFeature have tags here, but they are not in Features
                // and have no case in GetApplicationFolder, so asking any of them for its folder
                // throws.
                case AgentiFeature:
                    return FeatureTags.Agenti;
                case AnagraficaFeature:
                    return FeatureTags.Anagrafiche;
                case AreaGeograficaFeature:
                    return FeatureTags.AreeGeografiche;
                case ArticoloFeature:
                    return FeatureTags.Articoli;
                case AssegniFeature:
                    return FeatureTags.Assegni;
                case BancaFeature:
                    return FeatureTags.Banche;
                case BilancioFeature:
                    return FeatureTags.Bilanci;
                case BilancioCeeFeature:
                    return FeatureTags.BilancioCee;
                case CapiAreaFeature:
                    return FeatureTags.CapiArea;
                case CategoriaAnagraficaFeature:
                    return FeatureTags.CategorieAnagrafiche;
                case CategoriaMerceologicaFeature:
                    return FeatureTags.CategorieMerceologiche;
                case CausaleContabileFeature:
                    return FeatureTags.CausaliContabili;
                case CausaleDocumentoFeature:
                    return FeatureTags.CausaliDocumento;
                case CausaleIvaFeature:
                    return FeatureTags.CausaliIVA;
                case CausaleMagazzinoFeature:
                    return FeatureTags.CausaliMagazzino;
                case CausalePrimaNotaFeature:
                    return FeatureTags.CausaliPrimaNota;
                case ChiusureAnnualiFeature:
                    return FeatureTags.ChiusureAnnuali;
                // Tag names do not always mirror class names: LiquidazioneIvaFeature gives
                // ChiusuraIVA, TerminePagamentoFeature gives Pagamenti and
                // RicevuteFiscaliClientiFeature gives FattRicFisClienti. Find a mapping by its
                // case, not by the tag name you expect.
                case LiquidazioneIvaFeature:
                    return FeatureTags.ChiusuraIVA;
                case ClientiFeature:
                    return FeatureTags.Clienti;
                case ColoriFeature:
                    return FeatureTags.Colori;
                case DdtClientiFeature:
                    return FeatureTags.DDTClienti;
                case DdtFornitoriFeature:
                    return FeatureTags.DDTFornitori;
                case DistintaRiBaFeature:
                    return FeatureTags.DistinteRiBa;
                case ElaborazioneRegistroIvaFeature:
                    return FeatureTags.RegistriIVA_Elaborazione;
                case ElencoClientiFornitoriFeature:
                    return FeatureTags.ElencoClientiFornitori;
                case FattureProFormaClientiFeature:
                    return FeatureTags.FatturaProForma;
                case FattureAccompagnatorieClientiFeature:
                    return FeatureTags.FattAccClienti;
                case FattureAccompagnatorieFornitoriFeature:
                    return FeatureTags.FattAccFornitori;
                case FattureAccontoClientiFeature:
                    return FeatureTags.FattAccontoClienti;
                case FattureAccontoFornitoriFeature:
                    return FeatureTags.FatturaAccontoFornitori;
                case FattureDifferiteClientiFeature:
                    return FeatureTags.FattDifClienti;
                case FattureDifferiteFornitoriFeature:
                    return FeatureTags.FattDiffFornitori;
                case FattureProfessionistiClientiFeature:
                    return FeatureTags.FattProfClienti;
                case FattureProfessionistiFornitoriFeature:
                    return FeatureTags.FattProfFornitori;
                case FornitoriFeature:
                    return FeatureTags.Fornitori;
                case GenerazioneFattureDaDDTFeature:
                    return FeatureTags.FatturazioneDDT;
                case GiacenzeFeature:
                    return FeatureTags.Giacenze;
                case GiornaleMagazzinoFeature:
                    return FeatureTags.GiornaleMagazzino;
                case GruppoMerceologicoFeature:
                    return FeatureTags.GruppiMerceologici;
                case ImportaFeature:
                    return FeatureTags.Importa;
                case IndirizziFeature:
                    return FeatureTags.Indirizzi;
                case InventarioFeature:
                    return FeatureTags.Inventari;
                case LibroGiornaleFeature:
                    return FeatureTags.LibroGiornale;
                case ListinoClienteFeature:
                    return FeatureTags.ListiniClienti;
                case ListinoFornitoreFeature:
                    return FeatureTags.ListiniFornitori;
                case MagazzinoFeature:
                    return FeatureTags.Magazzini;
                case MarcaFeature:
                    return FeatureTags.Marche;
                case MastrinoFeature:
                    return FeatureTags.Mastrini;
                case ModalitaPagamentoFeature:
                    return FeatureTags.ModalitàPagamento;
                case ModelloContabileFeature:
                    return FeatureTags.ModelliContabili;
                case ModelliF24Feature:
                    return FeatureTags.ModelliF24;
                case ModelliFeature:
                    return FeatureTags.Modelli;
                case MovimentoMerceFeature:
                    return FeatureTags.MovimentiMerce;
                case NazioneFeature:
                    return FeatureTags.Nazioni;
                case NoteCreditoClientiFeature:
                    return FeatureTags.NoteCreditoClienti;
                case NoteCreditoFornitoriFeature:
                    return FeatureTags.NoteCreditoFornitori;
                case NoteDebitoClientiFeature:
                    return FeatureTags.NoteDebitoClienti;
                case NoteDebitoFornitoriFeature:
                    return FeatureTags.NoteDebitoFornitori;
                case OrdiniClientiFeature:
                    return FeatureTags.OrdiniClienti;
                case OrdiniFornitoriFeature:
                    return FeatureTags.OrdiniFornitori;
                case TerminePagamentoFeature:
                    return FeatureTags.Pagamenti;
                case PartitaFeature:
                    return FeatureTags.Partite;
                case ContiFeature:
                    return FeatureTags.Conti;
                case PreferenzeFeature:
                    return FeatureTags.Preferenze;
                case PrestazioneFeature:
                    return FeatureTags.Prestazioni;
                case PreventiviClientiFeature:
                    return FeatureTags.PreventiviClienti;
                case PreventiviFornitoriFeature:
                    return FeatureTags.PreventiviFornitori;
                case PrezziAcquistoFeature:
                    return FeatureTags.PrezziAcquisto;
                case PrezziVenditaFeature:
                    return FeatureTags.PrezziVendita;
                case PrimaNotaFeature:
                    return FeatureTags.PrimaNota;
                case ProduttoreFeature:
                    return FeatureTags.Produttori;
                case RegistrazioneContabileFeature:
                    return FeatureTags.RegistrazioniContabili;
                case RegistroIvaFeature:
                    return FeatureTags.RegistriIva;
                case RepartiFeature:
                    return FeatureTags.Reparti;
                case ResiClientiFeature:
                    return FeatureTags.ResoCliente;
                case RicevuteFiscaliClientiFeature:
                    return FeatureTags.FattRicFisClienti;
                case ScadenzaFeature:
                    return FeatureTags.Scadenze;
                case ScontriniFeature:
                    return FeatureTags.Scontrini;
                case SpesaFeature:
                    return FeatureTags.Spese;
                // SpesometroFeature is not in Features but is in the Contabilità legacy list, so
                // the tag overload of LicenseSupports depends on this case to find
                // FeatureTags.Spesometro there.
                case SpesometroFeature:
                    return FeatureTags.Spesometro;
                case StampaFeature:
                    return FeatureTags.Stampe;
                case StatisticheFeature:
                    return FeatureTags.Statistiche;
                case TagliaFeature:
                    return FeatureTags.Taglie;
                case UtentiFeature:
                    return FeatureTags.Utenti;
                case ValutaFeature:
                    return FeatureTags.Valute;
                case VettoriFeature:
                    return FeatureTags.Vettori;
                // Every class in Features and in the legacy product lists has a case above, so
                // NotFound comes only from null or from a type outside them. Because
                // LicenseSupports compares tags, passing FeatureTags.NotFound would match any such
                // unmapped feature in a product list.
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
            // Same throwaway-instance pattern as GetTag<TFeature>. It throws for any TFeature that
            // has no case in the extension overload below.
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
                // Each feature's folder is set case by case, and these cases are independent of
                // the order of the GetTag cases; a new feature needs an entry in both switches.
                case AnagraficaFeature:
                    return ApplicationFolders.Tabelle;
                case AreaGeograficaFeature:
                    return ApplicationFolders.Tabelle;
                case ArticoloFeature:
                    return ApplicationFolders.Tabelle;
                case AssegniFeature:
                    return ApplicationFolders.Contabilità;
                case BancaFeature:
                    return ApplicationFolders.Contabilità;
                case BilancioFeature:
                    return ApplicationFolders.Contabilità;
                case BilancioCeeFeature:
                    return ApplicationFolders.Contabilità;
                case CategoriaAnagraficaFeature:
                    return ApplicationFolders.Tabelle;
                case CategoriaMerceologicaFeature:
                    return ApplicationFolders.Tabelle;
                case CausaleContabileFeature:
                    return ApplicationFolders.Tabelle;
                case CausaleDocumentoFeature:
                    return ApplicationFolders.Tabelle;
                case CausaleIvaFeature:
                    return ApplicationFolders.Tabelle;
                case CausaleMagazzinoFeature:
                    return ApplicationFolders.Tabelle;
                // CausalePrimaNotaFeature is the only Causale* type filed under Contabilità; the
                // other four Causale* cases above return Tabelle.
                case CausalePrimaNotaFeature:
                    return ApplicationFolders.Contabilità;
                case ChiusureAnnualiFeature:
                    return ApplicationFolders.Contabilità;
                case LiquidazioneIvaFeature:
                    return ApplicationFolders.Contabilità;
                case ColoriFeature:
                    return ApplicationFolders.Tabelle;
                case DdtClientiFeature:
                    return ApplicationFolders.Vendite;
                case DdtFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case DistintaRiBaFeature:
                    return ApplicationFolders.Contabilità;
                case ElaborazioneRegistroIvaFeature:
                    return ApplicationFolders.Contabilità;
                case ElencoClientiFornitoriFeature:
                    return ApplicationFolders.Contabilità;
                case FattureProFormaClientiFeature:
                    return ApplicationFolders.Vendite;
                case FattureAccompagnatorieClientiFeature:
                    return ApplicationFolders.Vendite;
                case FattureAccompagnatorieFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case FattureAccontoClientiFeature:
                    return ApplicationFolders.Vendite;
                case FattureAccontoFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case FattureDifferiteClientiFeature:
                    return ApplicationFolders.Vendite;
                case FattureDifferiteFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case FattureProfessionistiClientiFeature:
                    return ApplicationFolders.Vendite;
                case FattureProfessionistiFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case GenerazioneFattureDaDDTFeature:
                    return ApplicationFolders.Vendite;
                case GiacenzeFeature:
                    return ApplicationFolders.Magazzino;
                case GiornaleMagazzinoFeature:
                    return ApplicationFolders.Magazzino;
                case GruppoMerceologicoFeature:
                    return ApplicationFolders.Tabelle;
                case ImportaFeature:
                    return ApplicationFolders.Servizi;
                case InventarioFeature:
                    return ApplicationFolders.Magazzino;
                case LibroGiornaleFeature:
                    return ApplicationFolders.Contabilità;
                case ListinoClienteFeature:
                    return ApplicationFolders.Vendite;
                case ListinoFornitoreFeature:
                    return ApplicationFolders.Acquisti;
                // MagazzinoFeature goes to Tabelle, not to ApplicationFolders.Magazzino. That
                // folder is returned only for GiacenzeFeature, GiornaleMagazzinoFeature,
                // InventarioFeature and MovimentoMerceFeature.
                case MagazzinoFeature:
                    return ApplicationFolders.Tabelle;
                case MarcaFeature:
                    return ApplicationFolders.Tabelle;
                case MastrinoFeature:
                    return ApplicationFolders.Contabilità;
                case ModalitaPagamentoFeature:
                    return ApplicationFolders.Tabelle;
                case ModelloContabileFeature:
                    return ApplicationFolders.Tabelle;
                case ModelliF24Feature:
                    return ApplicationFolders.Contabilità;
                case ModelliFeature:
                    return ApplicationFolders.Tabelle;
                case MovimentoMerceFeature:
                    return ApplicationFolders.Magazzino;
                case NazioneFeature:
                    return ApplicationFolders.Tabelle;
                case NoteCreditoClientiFeature:
                    return ApplicationFolders.Vendite;
                case NoteCreditoFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case NoteDebitoClientiFeature:
                    return ApplicationFolders.Vendite;
                case NoteDebitoFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case OrdiniClientiFeature:
                    return ApplicationFolders.Vendite;
                case OrdiniFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case TerminePagamentoFeature:
                    return ApplicationFolders.Tabelle;
                case PartitaFeature:
                    return ApplicationFolders.Contabilità;
                case ContiFeature:
                    return ApplicationFolders.Contabilità;
                // Servizi is returned only for ImportaFeature, PreferenzeFeature, StampaFeature,
                // StatisticheFeature and UtentiFeature.
                case PreferenzeFeature:
                    return ApplicationFolders.Servizi;
                case PrestazioneFeature:
                    return ApplicationFolders.Tabelle;
                case PreventiviClientiFeature:
                    return ApplicationFolders.Vendite;
                case PreventiviFornitoriFeature:
                    return ApplicationFolders.Acquisti;
                case PrezziAcquistoFeature:
                    return ApplicationFolders.Acquisti;
                case PrezziVenditaFeature:
                    return ApplicationFolders.Vendite;
                case PrimaNotaFeature:
                    return ApplicationFolders.Contabilità;
                case ProduttoreFeature:
                    return ApplicationFolders.Tabelle;
                case RegistrazioneContabileFeature:
                    return ApplicationFolders.Contabilità;
                // RegistroIvaFeature is filed under Tabelle, while ElaborazioneRegistroIvaFeature
                // above goes to Contabilità; the two are separate cases.
                case RegistroIvaFeature:
                    return ApplicationFolders.Tabelle;
                case RepartiFeature:
                    return ApplicationFolders.Tabelle;
                case ResiClientiFeature:
                    return ApplicationFolders.Vendite;
                case RicevuteFiscaliClientiFeature:
                    return ApplicationFolders.Vendite;
                case ScadenzaFeature:
                    return ApplicationFolders.Contabilità;
                case ScontriniFeature:
                    return ApplicationFolders.Vendite;
                case SpesaFeature:
                    return ApplicationFolders.Tabelle;
                // SpesometroFeature has a folder even though Features does not contain it, so
                // reading its folder from the legacy Contabilità list works.
                case SpesometroFeature:
                    return ApplicationFolders.Contabilità;
                case StampaFeature:
                    return ApplicationFolders.Servizi;
                case StatisticheFeature:
                    return ApplicationFolders.Servizi;
                case TagliaFeature:
                    return ApplicationFolders.Tabelle;
                case UtentiFeature:
                    return ApplicationFolders.Servizi;
                case ValutaFeature:
                    return ApplicationFolders.Tabelle;
                // Reached by null and by the tag-only types listed in GetTag. The exception is
                // created without a parameter name or custom message, so a caller sees only its
                // type and the default text.
                default:
                    throw new ArgumentOutOfRangeException();
            }
        }

        /// <summary>
        /// Restituisce il livello delle funzionalità nella GUI tradizionale
        /// </summary>
        public static UserLevels GetUserLevel(this IFeature feature)
        {
            // Only UtentiFeature gets Admin. Every other type, and null, gets User, so a new
            // feature that must be restricted needs its own case here.
            switch (feature)
            {
                case UtentiFeature:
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
            // Five features have their own values, 35 through 39. Anything else, null included,
            // returns 8, so a new case needs a value the rest of the GUI accepts.
            switch (feature)
            {
                case PreferenzeFeature:
                    return 39;
                case ScadenzaFeature:
                    return 38;
                case UtentiFeature:
                    return 37;
                case StampaFeature:
                    return 36;
                case StatisticheFeature:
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
            // Thirteen features return 1. All others, null included, return 0, so this method only
            // ever yields 0 or 1.
            switch (feature)
            {
                case AreaGeograficaFeature:
                    return 1;
                case CausaleDocumentoFeature:
                    return 1;
                case CategoriaAnagraficaFeature:
                    return 1;
                case NazioneFeature:
                    return 1;
                case ModalitaPagamentoFeature:
                    return 1;
                case ValutaFeature:
                    return 1;
                case RepartiFeature:
                    return 1;
                case CategoriaMerceologicaFeature:
                    return 1;
                case GruppoMerceologicoFeature:
                    return 1;
                case MarcaFeature:
                    return 1;
                case ModelliFeature:
                    return 1;
                case CausaleMagazzinoFeature:
                    return 1;
                case ModelloContabileFeature:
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
            // Each listed value is distinct, so no two features share a shortcut. Any unlisted
            // feature, or null, gets 0. A new case should use a value not already returned here.
            switch (feature)
            {
                case AnagraficaFeature:
                    return 131143;
                case ArticoloFeature:
                    return 131156;
                case OrdiniClientiFeature:
                    return 131120;
                case PreventiviClientiFeature:
                    return 131141;
                case DdtClientiFeature:
                    return 131140;
                case FattureAccompagnatorieClientiFeature:
                    return 131137;
                case FattureDifferiteClientiFeature:
                    return 131142;
                case FattureProFormaClientiFeature:
                    return 131152;
                case NoteCreditoClientiFeature:
                    return 131150;
                case RicevuteFiscaliClientiFeature:
                    return 131145;
                case ListinoClienteFeature:
                    return 131148;
                case DdtFornitoriFeature:
                    return 196676;
                case FattureAccompagnatorieFornitoriFeature:
                    return 196673;
                case FattureDifferiteFornitoriFeature:
                    return 196678;
                case NoteCreditoFornitoriFeature:
                    return 196686;
                case OrdiniFornitoriFeature:
                    return 196687;
                case ListinoFornitoreFeature:
                    return 196684;
                case ScadenzaFeature:
                    return 131155;
                case RegistrazioneContabileFeature:
                    return 131154;
                case MastrinoFeature:
                    return 131149;
                case PrimaNotaFeature:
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
            // A new list holding new instances is built on every get, so changing the returned
            // list or its items never affects later reads or other callers.
            get
            {
                // Every class here has a case in both GetTag and GetApplicationFolder, so reading
                // the tag or folder of each item never yields NotFound and never throws.
                // SpesometroFeature and the tag-only types from GetTag are left out.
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
            var keepTrace = false;
            // The returned license is used directly: ProductName is read with no null check, so a
            // valid object from GetLicense is a precondition.
            var license = LicenzaUtils.GetLicense(licenseKey, keepTrace);

            List<IFeature> features;
            // Only ProductUtils.ProductFeatures is consulted here, not LegacyProductFeatures.
            // Names are compared with ordinal, case-sensitive string equality, and Any stops at
            // the first match. An unknown product name makes TryGetValue fail, so the result is
            // false.
            return ProductUtils.ProductFeatures.TryGetValue(license.ProductName, out features) && features.Any(x => x.Name == featureName);
        }

        /// <summary>
        /// Restituisce True se una data chiave di licenza licenza supporta una data funzionalità della
        /// GUI tradizionale, identificata dal suo tag
        /// </summary>
        public static bool LicenseSupports(string licenseKey, FeatureTags tag)
        {
            var keepTrace = false;
            // Same precondition as the name overload: ProductName is read directly from the
            // license returned for the key.
            var license = LicenzaUtils.GetLicense(licenseKey, keepTrace);

            List<IFeature> features;
            // The current product list is checked first, and a hit returns true at once without
            // looking at the legacy table.
            if (ProductUtils.ProductFeatures.TryGetValue(license.ProductName, out features))
            {
                // Each feature is mapped through GetTag, so a type without a GetTag case
                // contributes NotFound rather than being skipped.
                if (features.Select(x => x.GetTag()).Contains(tag))
                    return true;
            }

            // Fallback reached when the product is not in ProductFeatures or its list lacks the
            // tag. The key lookup uses the default string comparer, so ProductName must equal a
            // ProductUtils constant exactly, including case.
            if (LegacyProductFeatures.TryGetValue(license.ProductName, out features))
            {
                // Example: for a Fatturazione license asking for FeatureTags.Giacenze, if the
                // current list lacks it, the 19-entry Fatturazione legacy list is searched.
                // GiacenzeFeature appears only from PiccolaImpresa upward, so the result is false.
                return features.Select(x => x.GetTag()).Contains(tag);
            }

            // False when the product is in neither table, or when neither list yields the tag.
            return false;
        }

        /// <summary>
        /// Built once during static initialization and only read afterwards, through TryGetValue.
        /// The collection initializer calls Add, so if two of these ProductUtils constants were
        /// equal, type initialization would throw and every member of the class would become
        /// unusable. Each value is the product's own list followed by the five common features: 19
        /// entries for Fatturazione, 8 for Contabilità, 20 for PiccolaImpresa, 30 for ImpresaPlus
        /// and 33 for Professional.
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
        /// Called once per dictionary entry, so each product gets its own five instances appended
        /// after its specific list.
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
        /// Also nested inside the PiccolaImpresa list and, through it, the ImpresaPlus and
        /// Professional lists, so a change here affects four products.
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
        /// ChiusureAnnualiFeature is in both this list and the Fatturazione list, so the
        /// Professional list, which concatenates both, holds it twice. Contains and Any give the
        /// same result despite the duplicate.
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
        /// GiacenzeFeature followed by the full Fatturazione list gives 1 + 14 = 15 entries, before
        /// the common five are added.
        /// </summary>
        private static List<IFeature> BuildLegacyPiccolaImpresaFeatures()
        {
            return new List<IFeature>
            {
                new GiacenzeFeature(),
            }.Concat(BuildLegacyFatturazioneFeatures()).ToList();
        }

        /// <summary>
        /// Its own ten entries come before the 15 of the PiccolaImpresa list, giving 25, and 30
        /// once the common five are appended in the dictionary.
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

        private static List<IFeature> BuildLegacyProfessionalFeatures()
        {
            // Contabilità's 3 entries plus ImpresaPlus's 25 give 28, and 33 after the common five,
            // with ChiusureAnnualiFeature counted twice.
            return BuildLegacyContabilitaFeatures().Concat(BuildLegacyImpresaPlusFeatures()).ToList();
        }
    }
}
