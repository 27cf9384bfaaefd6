/*
 * Checks the query text that list, expand and distinct options write, the same text that
 * Query.Filter and Query.Order read back.
 */
using Xunit;

namespace Lanterex.Tests;

public class QueryStringTests
{
    [Fact]
    public void List_options_write_expand_paging_order_and_filters()
    {
        var options = new ListOptions<Anagrafica> { Skip = 20, Take = 10, SkipTotalCount = true };
        options.AddExpand(x => x.Nazione);
        options.AddSort(x => x.RagioneSociale1);
        options.AddSort("Codice", Direction.Descending);
        options.AddFilter(x => x.Nazione!.Nome, Operator.StartsWith, "It");
        options.AddFilter("DataInserimento", Operator.GreaterThanOrEqualTo, new DateTime(2024, 12, 31, 23, 59, 0), Connector.Or);
        var group = FilterUtils<Anagrafica>.NewAggregateFilter(new[]
        {
            FilterUtils<Anagrafica>.NewFilter("Codice", Operator.EqualTo, ""),
            FilterUtils<Anagrafica>.NewFilter("Email", Operator.NotEqualTo, null!, Connector.Or)
        });
        options.AddFilter(group);

        // Expand comes first, then paging, a bare skipTotalCount flag, order keys with '-' for
        // descending, then the filter; each filter carries the connector to the next, so the Or on
        // DataInserimento joins it to the group and Email's Or is dropped as it is last. Dates
        // read dd/MM/yyyy HH:mm:ss, an empty string "", null null.
        Assert.Equal("expand=Nazione&skip=20&take=10&skipTotalCount&order=RagioneSociale1,-Codice"
            + "&filter=Nazione.Nome $sw It $and,DataInserimento $gte 31/12/2024 23:59:00 $or,[Codice $eq \"\" $and,Email $ne null]",
            options.ToQueryString());
    }

    [Fact]
    public void Empty_list_options_give_an_empty_query()
        => Assert.Equal("", new ListOptions<Articolo>().ToQueryString());

    [Fact]
    public void Operators_connectors_and_enum_values()
    {
        var ops = Enum.GetValues<Operator>().Select(o => o.ToQueryString());
        Assert.Equal("$eq $ne $lt $gt $lte $gte $ct $nct $sw $ew", string.Join(" ", ops));
        // Connector.None has no text of its own; inside a filter it writes nothing, so the group
        // after Tipo follows a bare comma, which Query.Filter joins with and.
        Assert.Throws<ArgumentOutOfRangeException>(() => Connector.None.ToQueryString());

        var options = new ListOptions<Scadenza>();
        options.AddFilter("Tipo", Operator.EqualTo, TipoScadenza.PagamentoFornitore, Connector.None);
        Assert.Equal($"filter=Tipo $eq {(int)TipoScadenza.PagamentoFornitore}", options.ToQueryString());
        options.AddFilter(FilterUtils<Scadenza>.NewAggregateFilter(new[] { FilterUtils<Scadenza>.NewFilter("Id", Operator.GreaterThan, 1) }, Connector.None));
        Assert.Equal($"filter=Tipo $eq {(int)TipoScadenza.PagamentoFornitore},[Id $gt 1]", options.ToQueryString());
    }

    [Fact]
    public void Expand_and_distinct_options()
    {
        var expand = new ExpandOptions<Articolo>();
        expand.AddExpand(x => x.Marca);
        // An empty name adds nothing to the query.
        expand.AddExpand("");
        expand.AddExpand("Reparto");
        Assert.Equal("expand=Marca&expand=Reparto", expand.ToQueryString());

        Assert.Equal("selector=-Nome&skip=10", new DistinctOptions { Selector = new OrderBy("Nome", Direction.Descending), Skip = 10 }.ToQueryString());
    }
}
