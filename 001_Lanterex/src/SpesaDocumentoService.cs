/*
 * Binds the inherited CompanyServiceBase operations to SpesaDocumento, adding nothing.
 */
namespace Lanterex
{
    public class SpesaDocumentoService : CompanyServiceBase<SpesaDocumento>
    {
    }
}
