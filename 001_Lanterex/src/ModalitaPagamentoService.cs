/*
 * Binds the inherited CompanyServiceBase operations to ModalitaPagamento, adding nothing.
 */
namespace Lanterex
{
    public class ModalitaPagamentoService : CompanyServiceBase<ModalitaPagamento>
    {
    }
}
