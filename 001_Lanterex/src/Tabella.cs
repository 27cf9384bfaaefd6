/*
 * Code/description pair shared by three lookup subclasses that add nothing; it is not a
 * BaseEntity, so it has no Id or concurrency token.
 */
using System.ComponentModel.DataAnnotations;

namespace Lanterex
{
    public abstract class Tabella
    {
        public string Codice { get; set; }
        public string Descrizione { get; set; }
    }

    public class CassaPrevidenziale : Tabella
    {
    }

    public class CodicePagamento : Tabella
    {
    }

    public class NaturaIva : Tabella
    {
    }
}
