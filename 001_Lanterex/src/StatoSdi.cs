namespace Lanterex
{
    public enum StatoSdi
    {
        DocumentoPresoInCarico,
        DocumentoInviato,
        ServizioNonDisponibile,
        UtenteNonAbilitato,
        DocumentoConsegnato,
        DocumentoNonConsegnato,
        DocumentoScartato,
        DocumentoAccettatoDalDestinatario,
        DocumentoRifiutatoDalDestinatario,
        DocumentoConImpossibilitàDiRecapito,
        DecorrenzaTermini
    }
}
