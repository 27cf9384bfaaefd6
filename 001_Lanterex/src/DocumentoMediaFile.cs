/*
 * Media file entity tied to a single document by its integer id.
 */
namespace Lanterex
{
    public class DocumentoMediaFile: MediaFile
    {
        public int DocumentoId { get; set; }
    }
}
