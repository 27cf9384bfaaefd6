/*
 * Extends the read-only base service for Evento so that every item returned by a successful List
 * or Get is passed through Utils.DeserializeEventoObject before the caller sees it. Failed
 * responses are returned exactly as the base produced them.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Lanterex
{
    public class EventoService : ReadOnlyServiceBase<Evento>
    {
        public override async Task<Response<List<Evento>>> List(ListOptions<Evento> options = null, bool refresh = false, RequestSettings settings = null)
        {
            // Perform request adding options and request settings
            Response<List<Evento>> response = await base.List(options, refresh, settings);
            // Returning early on failure means a failed response's Result is never iterated.
            if (!response.IsSuccess) return response;

            // Deserialize events
            foreach (Evento evento in response.Result) Utils.DeserializeEventoObject(evento);
            return response;
        }

        public override async Task<Response<Evento>> Get(int id, ExpandOptions<Evento> expandOptions = null, bool refresh = false, RequestSettings settings = null)
        {
            // Perform request
            Response<Evento> response = await base.Get(id, expandOptions, refresh, settings);
            if (!response.IsSuccess) return response;

            // Deserialize event
            Utils.DeserializeEventoObject(response.Result);

            // Return response
            return response;
        }
    }
}
