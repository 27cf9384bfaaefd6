/*
 * Binds the inherited CompanyServiceBase operations to ProgressivoInvio, adding nothing.
 */
using System.Net.Http;

namespace Lanterex
{
    public class FatturaElettronicaService : CompanyServiceBase<ProgressivoInvio>
    {
    }
}
