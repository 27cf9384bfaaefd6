namespace Lanterex20.Enums.Listini
{
    /// <summary>Kind of a price list, stored in Listini.TipoListino.</summary>
    public enum Tipo
    {
        Vendita,
    }

    /// <summary>How a price list computes its prices, stored in Listini.CalcoloPrezzo.</summary>
    public enum CalcoloPrezzi
    {
        NormaleConRivalutazioneIVA,
    }
}
