/*
 * Abstract entity base adding a string Data; DocumentoMediaFile extends it.
 */
namespace Lanterex
{
    public abstract class MediaFile: BaseEntity
    {
        public string Data { get; set; }
    }
}
