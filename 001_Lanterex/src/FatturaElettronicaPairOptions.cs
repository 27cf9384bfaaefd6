namespace Lanterex
{
    /// <summary>
    /// Pairs a document id with a progressive number or file name.
    /// </summary>
    public class FatturaElettronicaPairOptions
    {
        /// <summary>
        /// Id del documento
        /// </summary>
        public int DocumentoId { get; set; }

        /// <summary>
        /// Numero progressivo, oppure nome del file
        /// </summary>
        public string Progressivo { get; set; } = null!;

        /// <summary>
        /// Nome del file
        /// </summary>
        public string? FileName { get; set; }
    }
}
