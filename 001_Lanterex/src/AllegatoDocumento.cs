/*
 * A document attachment: name, description, format, document date and number, with the file
 * content held as raw bytes.
 */
using System;

namespace Lanterex
{
  public class AllegatoDocumento
  {
    public string Nome { get; set; }

    public string Descrizione { get; set; }

    public string Formato { get; set; }

    public DateTime DataDocumento { get; set; }

    public string NumeroDocumento { get; set; }

    public byte[] Allegato { get; set; }
  }
}
