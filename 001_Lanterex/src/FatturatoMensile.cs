/*
 * Pairs a period date with a decimal amount for monthly turnover.
 */
using System;

namespace Lanterex
{
    public class FatturatoMensile
    {
        public DateTime Periodo { get; set; }
        public decimal Importo { get; set; }
    }
}
