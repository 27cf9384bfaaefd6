<?xml version="1.0" encoding="utf-8"?>
<!-- Stand-in for the real Lanterex20 web API, not the real service: the style sheet
     (StyleSheet.Standard) that renders a stored e-invoice XML (FatturaPA 1.2) to HTML. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:p="http://ivaservizi.agenziaentrate.gov.it/docs/xsd/fatture/v1.2" exclude-result-prefixes="p">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:template match="/p:FatturaElettronica">
    <html>
      <head><title>Fattura elettronica</title></head>
      <body>
        <xsl:apply-templates select="FatturaElettronicaHeader/CedentePrestatore | FatturaElettronicaHeader/CessionarioCommittente"/>
        <xsl:for-each select="FatturaElettronicaBody">
          <xsl:variable name="dg" select="DatiGenerali/DatiGeneraliDocumento"/>
          <h2><xsl:value-of select="$dg/TipoDocumento"/> n. <xsl:value-of select="$dg/Numero"/> del <xsl:value-of select="$dg/Data"/></h2>
          <table border="1">
            <tr><th>#</th><th>Descrizione</th><th>Quantità</th><th>Prezzo</th><th>Importo</th><th>IVA %</th></tr>
            <xsl:for-each select="DatiBeniServizi/DettaglioLinee">
              <tr>
                <td><xsl:value-of select="NumeroLinea"/></td><td><xsl:value-of select="Descrizione"/></td><td><xsl:value-of select="Quantita"/></td>
                <td><xsl:value-of select="PrezzoUnitario"/></td><td><xsl:value-of select="PrezzoTotale"/></td><td><xsl:value-of select="AliquotaIVA"/></td>
              </tr>
            </xsl:for-each>
          </table>
          <xsl:for-each select="DatiBeniServizi/DatiRiepilogo">
            <p>IVA <xsl:value-of select="AliquotaIVA"/>%: imponibile <xsl:value-of select="ImponibileImporto"/>, imposta <xsl:value-of select="Imposta"/></p>
          </xsl:for-each>
          <p><b>Totale documento <xsl:value-of select="$dg/Divisa"/>&#160;<xsl:value-of select="$dg/ImportoTotaleDocumento"/></b></p>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
  <xsl:template match="CedentePrestatore | CessionarioCommittente">
    <h3><xsl:value-of select="local-name()"/></h3>
    <p>
      <xsl:value-of select="DatiAnagrafici/Anagrafica/Denominazione"/><br/>
      P.IVA <xsl:value-of select="DatiAnagrafici/IdFiscaleIVA/IdCodice"/><br/>
      <xsl:value-of select="Sede/Indirizzo"/>, <xsl:value-of select="Sede/CAP"/>&#160;<xsl:value-of select="Sede/Comune"/>
    </p>
  </xsl:template>
</xsl:stylesheet>
