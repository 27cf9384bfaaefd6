namespace Lanterex
{
    public enum DocumentoFiscale
    {
        NonFiscale
    }
}
