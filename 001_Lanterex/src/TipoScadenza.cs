namespace Lanterex
{
    public enum TipoScadenza
    {
        IncassoCliente,
        IncassoFornitore,
        PagamentoCliente,
        PagamentoFornitore
    }
}
