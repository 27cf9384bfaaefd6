/*
 * A MediaFile tied to an Articolo through ArticoloId, with a FieldName string.
 */
namespace Lanterex
{
  public class ArticoloMediaFile: MediaFile
  {
    public int ArticoloId { get; set; }

    public string FieldName { get; set; }
  }
}
