/*
 * SDI settings holding an API key, a nullable last-download timestamp and two boolean switches,
 * each mapped to its own explicitly named column with the sdi prefix.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex;

public class ImpostazioniSdi : BaseEntity
{
    #region Properties
    
    [Column("sdiapikey")]
    [ApiKey]
    public string ApiKeySdi { get; set; }

    [Column("sdiultimodownload")]
    public DateTime? UltimoDownloadSdi { get; set; }

    [Column("sdiexportaspdf")]
    public bool IncludiPdfSdi { get; set; }

    [Column("sdiabbinaarticoli")]
    public bool AbbinaArticoliSdi { get; set; }
    #endregion
}
