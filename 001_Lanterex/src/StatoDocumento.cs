namespace Lanterex
{
    public enum StatoDocumento
    {
        OrdineAnnullato,
        OrdineParzialmenteEvaso,
        OrdineEvaso,
        PreventivoChiuso,
        ResoAccreditato,
        DdtNonFatturare,
        FatturaAccontoScontataInFattura
    }
}
