// Stand-in for the real Lanterex20 web API, not the real service: the customer API, one generic
// store per endpoint of Configuration.Endpoints, and the code tables of the e-invoice format.
namespace Lanterex.WebApi;

public static class CustomerApi
{
    /// <summary>
    /// Endpoints that are not company scoped, and whether they are read-only.
    /// </summary>
    private static readonly Dictionary<Type, bool> Global = new() { [typeof(Azienda)] = true, [typeof(Evento)] = true, [typeof(WebHook)] = false };

    public static void Map(RouteGroupBuilder customer, Db db)
    {
        var company = customer.MapGroup("{cid:int}");
        foreach (var (type, endpoint) in Configuration.Endpoints)
        {
            if (Global.TryGetValue(type, out var readOnly)) Crud.Map(customer, endpoint, type, db, readOnly);
            else if (typeof(IEntity).IsAssignableFrom(type) && type != typeof(Account)) Crud.Map(company, endpoint, type, db);
        }
        ComputeApi.Map(company, db);
        FatturaXml.Map(company, db);
        company.MapGet("tabelle/{name}", (HttpContext c, string name) =>
        {
            Crud.Company(c, db);
            return Tables.TryGetValue(name, out var table)
                ? StandIn.Ok(table.Split('|').Select(row => row.Split('=')).Select(r => new { Codice = r[0], Descrizione = r[1] }).ToList())
                : throw new ApiError(404, $"No table '{name}'");
        });
    }

    /// <summary>
    /// The code tables of the Italian e-invoice format (FatturaPA 1.2): Natura, TipoCassa,
    /// ModalitaPagamento.
    /// </summary>
    private static readonly Dictionary<string, string> Tables = new()
    {
        ["naturaiva"] = "N1=Escluse ex art. 15|N2.1=Non soggette ad IVA ai sensi degli artt. da 7 a 7-septies del DPR 633/72|N2.2=Non soggette - altri casi|" +
            "N3.1=Non imponibili - esportazioni|N3.2=Non imponibili - cessioni intracomunitarie|N3.3=Non imponibili - cessioni verso San Marino|" +
            "N3.4=Non imponibili - operazioni assimilate alle cessioni all'esportazione|N3.5=Non imponibili - a seguito di dichiarazioni d'intento|" +
            "N3.6=Non imponibili - altre operazioni che non concorrono alla formazione del plafond|N4=Esenti|N5=Regime del margine / IVA non esposta in fattura|" +
            "N6.1=Inversione contabile - cessione di rottami e altri materiali di recupero|N6.2=Inversione contabile - cessione di oro e argento|" +
            "N6.3=Inversione contabile - subappalto nel settore edile|N6.4=Inversione contabile - cessione di fabbricati|N6.5=Inversione contabile - cessione di telefoni cellulari|" +
            "N6.6=Inversione contabile - cessione di prodotti elettronici|N6.7=Inversione contabile - prestazioni comparto edile e settori connessi|" +
            "N6.8=Inversione contabile - operazioni settore energetico|N6.9=Inversione contabile - altri casi|N7=IVA assolta in altro stato UE",
        ["cassaprevidenziale"] = "TC01=Cassa nazionale previdenza e assistenza avvocati e procuratori legali|TC02=Cassa previdenza dottori commercialisti|" +
            "TC03=Cassa previdenza e assistenza geometri|TC04=Cassa nazionale previdenza e assistenza ingegneri e architetti liberi professionisti|TC05=Cassa nazionale del notariato|" +
            "TC06=Cassa nazionale previdenza e assistenza ragionieri e periti commerciali|TC07=Ente nazionale assistenza agenti e rappresentanti di commercio (ENASARCO)|" +
            "TC08=Ente nazionale previdenza e assistenza consulenti del lavoro (ENPACL)|TC09=Ente nazionale previdenza e assistenza medici (ENPAM)|" +
            "TC10=Ente nazionale previdenza e assistenza farmacisti (ENPAF)|TC11=Ente nazionale previdenza e assistenza veterinari (ENPAV)|" +
            "TC12=Ente nazionale previdenza e assistenza impiegati dell'agricoltura (ENPAIA)|TC13=Fondo previdenza impiegati imprese di spedizione e agenzie marittime|" +
            "TC14=Istituto nazionale previdenza giornalisti italiani (INPGI)|TC15=Opera nazionale assistenza orfani sanitari italiani (ONAOSI)|" +
            "TC16=Cassa autonoma assistenza integrativa giornalisti italiani (CASAGIT)|TC17=Ente previdenza periti industriali e periti industriali laureati (EPPI)|" +
            "TC18=Ente previdenza e assistenza pluricategoriale (EPAP)|TC19=Ente nazionale previdenza e assistenza biologi (ENPAB)|" +
            "TC20=Ente nazionale previdenza e assistenza professione infermieristica (ENPAPI)|TC21=Ente nazionale previdenza e assistenza psicologi (ENPAP)|TC22=INPS",
        ["codicepagamento"] = "MP01=Contanti|MP02=Assegno|MP03=Assegno circolare|MP04=Contanti presso Tesoreria|MP05=Bonifico|MP06=Vaglia cambiario|MP07=Bollettino bancario|" +
            "MP08=Carta di pagamento|MP09=RID|MP10=RID utenze|MP11=RID veloce|MP12=RIBA|MP13=MAV|MP14=Quietanza erario|MP15=Giroconto su conti di contabilità speciale|" +
            "MP16=Domiciliazione bancaria|MP17=Domiciliazione postale|MP18=Bollettino di c/c postale|MP19=SEPA Direct Debit|MP20=SEPA Direct Debit CORE|" +
            "MP21=SEPA Direct Debit B2B|MP22=Trattenuta su somme già riscosse|MP23=PagoPA",
    };
}
