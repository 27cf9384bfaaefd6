/*
 * Entity of fixed values used to fill an electronic invoice header. It holds issuer and
 * transmitter country codes, the send progressive number, professional register data, tax regime,
 * registered office and permanent establishment address parts, and REA company register data. It
 * also has two parallel identity groups, one for a representative and one for an intermediary.
 * Every string has a StringLength maximum, which validation enforces and which the Entity
 * Framework mapping uses as column size. Only DataIscrizioneAlbo and ReaCapitaleSociale are
 * nullable value types, so only they can be left explicitly unset.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class FatturaElettronicaXmlTemplate: BaseEntity
    {
        /// <summary>
        /// Two-character fields such as this one, the country codes, provinces and REA flags reject
        /// longer values on validation.
        /// </summary>
        [StringLength(2)]
        public string SoggettoEmittente { get; set; }
        [StringLength(2)]
        public string IdTrasmittenteIdPaese { get; set; }
        [StringLength(2)]
        public string CedentePrestatoreIdPaese { get; set; }
        /// <summary>
        /// At most 10 characters, so a progressive such as "0000000001" fits exactly.
        /// </summary>
        [StringLength(10)]
        public string ProgressivoInvio { get; set; }
        [StringLength(60)]
        public string AlboProfessionale { get; set; }
        [StringLength(2)]
        public string ProvinciaAlbo { get; set; }
        [StringLength(60)]
        public string NumeroIscrizioneAlbo { get; set; }
        public DateTime? DataIscrizioneAlbo { get; set; }
        [StringLength(4)]
        public string RegimeFiscale { get; set; }
        [StringLength(2)]
        public string SedeNazione { get; set; }
        [StringLength(8)]
        public string SedeNumeroCivico { get; set; }
        [StringLength(60)]
        public string StabileOrganizzazioneIndirizzo { get; set; }
        [StringLength(8)]
        public string StabileOrganizzazioneNumeroCivico { get; set; }
        [StringLength(5)]
        public string StabileOrganizzazioneCap { get; set; }
        [StringLength(60)]
        public string StabileOrganizzazioneComune { get; set; }
        [StringLength(2)]
        public string StabileOrganizzazioneProvincia { get; set; }
        [StringLength(2)]
        public string StabileOrganizzazioneNazione { get; set; }
        [StringLength(2)]
        public string ReaUfficio { get; set; }
        /// <summary>
        /// Nullable, so an unknown share capital stays distinct from a capital of zero.
        /// </summary>
        public decimal? ReaCapitaleSociale { get; set; }
        [StringLength(2)]
        public string ReaSocioUnico { get; set; }
        [StringLength(2)]
        public string ReaStatoLiquidazione { get; set; }
        /// <summary>
        /// Representative group limits: country 2, identifier code 28, fiscal code 16, name 80 or
        /// given and family names 60 each, title 10, EORI code 17.
        /// </summary>
        [StringLength(2)]
        public string RappresentanteIdPaese { get; set; }
        [StringLength(28)]
        public string RappresentanteIdCodice { get; set; }
        [StringLength(16)]
        public string RappresentanteCodiceFiscale { get; set; }
        [StringLength(80)]
        public string RappresentanteDenominazione { get; set; }
        [StringLength(60)]
        public string RappresentanteNome { get; set; }
        [StringLength(60)]
        public string RappresentanteCognome { get; set; }
        [StringLength(10)]
        public string RappresentanteTitolo { get; set; }
        [StringLength(17)]
        public string RappresentanteCodEori { get; set; }
        /// <summary>
        /// The intermediary group repeats the representative group's fields and limits one for one.
        /// </summary>
        [StringLength(2)]
        public string IntermediarioIdPaese { get; set; }
        [StringLength(28)]
        public string IntermediarioIdCodice { get; set; }
        [StringLength(16)]
        public string IntermediarioCodiceFiscale { get; set; }
        [StringLength(80)]
        public string IntermediarioDenominazione { get; set; }
        [StringLength(60)]
        public string IntermediarioNome { get; set; }
        [StringLength(60)]
        public string IntermediarioCognome { get; set; }
        [StringLength(10)]
        public string IntermediarioTitolo { get; set; }
        [StringLength(17)]
        public string IntermediarioCodEori { get; set; }
    }
}
