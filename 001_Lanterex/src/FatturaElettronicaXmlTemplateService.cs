/*
 * Binds the inherited CompanyServiceBase operations to FatturaElettronicaXmlTemplate, unchanged.
 */
namespace Lanterex
{
    public class FatturaElettronicaXmlTemplateService : CompanyServiceBase<FatturaElettronicaXmlTemplate>
    {
    }
}
