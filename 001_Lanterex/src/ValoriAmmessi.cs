using System.Collections.Generic;

namespace Lanterex
{
    /// <summary>
    /// Values allowed for the fields that take one of a fixed set of strings.
    /// </summary>
    public static class ValoriAmmessi
    {
        public static class Preferenze
        {
            public static IEnumerable<ValoreAmmesso> Sesso { get; } = new[]
            {
                new ValoreAmmesso("Maschio", "M"),
                new ValoreAmmesso("Femmina", "F")
            };

            /// <summary>
            /// The article fields an article search may look in.
            /// </summary>
            public static IEnumerable<ValoreAmmesso> RicercaArticolo { get; } = new[]
            {
                new ValoreAmmesso("Codice"),
                new ValoreAmmesso("Nome"),
                new ValoreAmmesso("NomeBreve"),
                new ValoreAmmesso("CodiceFornitore"),
                new ValoreAmmesso("CodiceProduttore"),
                new ValoreAmmesso("BarCode")
            };

            /// <summary>
            /// The payment reasons of the CU certification form, by their code.
            /// </summary>
            public static IEnumerable<ValoreAmmesso> CausalePagamentoModelloCU { get; } = new[]
            {
                "A", "B", "C", "D", "E", "G", "H", "I", "L", "L1", "M", "M1", "M2", "N", "O", "O1", "P", "Q", "R", "S", "T", "U", "V", "V1", "V2", "W", "X", "Y", "ZO"
            }.Select(code => new ValoreAmmesso(code)).ToArray();
        }
    }
}
