/*
 * Totals of credit, debit and balance for one period, with no column mappings.
 */
using System;

namespace Lanterex
{
    public class CreditoDebitoMensile
    {
        public DateTime Periodo { get; set; }
        public decimal Credito { get; set; }
        public decimal Debito { get; set; }
        public decimal Saldo { get; set; }
    }
}
