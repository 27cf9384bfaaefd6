namespace Lanterex
{
    public enum StatoDocumento
    {
        None,
        OrdineAnnullato,
        OrdineParzialmenteEvaso,
        OrdineEvaso,
        PreventivoChiuso,
        ResoAccreditato,
        DdtNonFatturare,
        FatturaAccontoScontataInFattura
    }
}
