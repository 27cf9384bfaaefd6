/*
 * Binds the inherited CompanyServiceBase operations to Pagamento, adding nothing.
 */
namespace Lanterex
{
    public class PagamentoService : CompanyServiceBase<Pagamento>
    {
    }
}
