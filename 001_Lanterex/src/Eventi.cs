/*
 * Builds the list of event names once per process, in the static constructor. The list holds the
 * wildcard "*", then Create, Update and Delete for each supported entity type, then Documento.Emit
 * and FatturaElettronicaXml.Export. EventoAttribute checks submitted values against Available, so
 * a type added to SupportedEntities gets its three names automatically.
 */
using System.Collections.Generic;

namespace Lanterex
{
  public static class Eventi
  {
    public static readonly List<System.Type> SupportedEntities;

    public static List<string> Available { get; }

    static Eventi()
    {
      SupportedEntities = new List<System.Type>()
      {
          typeof(Anagrafica), typeof(AreaGeografica), typeof(Articolo), typeof(Banca) , typeof(CategoriaAnagrafica), typeof(CategoriaMerceologica) ,
          typeof(CausaleDocumento), typeof(CausaleIva), typeof(CausaleMagazzino), typeof(Documento), typeof(GruppoMerceologico), typeof(Indirizzo),
          typeof(Listino), typeof(Magazzino), typeof(Marca), typeof(ModalitaPagamento), typeof(Nazione), typeof(Pagamento), typeof(Preferenze),
          typeof(Prestazione), typeof(Prezzo), typeof(Produttore), typeof(Reparto), typeof(RisorsaFinanziaria), typeof(Scadenza), typeof(Spesa),
          typeof(Taglia), typeof(Valuta), typeof(FatturaElettronicaXml)
      };

      Available = new List<string>
      {
        "*",
      };

      foreach (var type in SupportedEntities)
      {
        // Each name is the simple type name, a dot and the operation, e.g. "Articolo.Update". With
        // the 29 listed types the loop adds 87 entries, which makes 90 with "*" and the two extra
        // names.
        Available.Add(type.Name + "." + EventTypes.Create);
        Available.Add(type.Name + "." + EventTypes.Update);
        Available.Add(type.Name + "." + EventTypes.Delete);
      }

      Available.Add("Documento." + EventTypes.Emit);

      Available.Add("FatturaElettronicaXml." + EventTypes.Export);
    }

    /// <summary>
    /// These are the operation suffixes placed after the dot; each one returns a fixed string.
    /// </summary>
    public static class EventTypes
    {
      public static string Create => "Create";

      public static string Update => "Update";

      public static string Delete => "Delete";

      public static string Emit => "Emit";

      public static string Export => "Export";
    }
  }
}
