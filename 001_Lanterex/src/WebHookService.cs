/*
 * Uses ServiceBase rather than CompanyServiceBase, typed for WebHook, with no additions.
 */
namespace Lanterex
{
    public class WebHookService : ServiceBase<WebHook>
    {
    }
}
