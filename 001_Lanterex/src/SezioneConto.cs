namespace Lanterex
{
    /// <summary>
    /// Side of an account: debit or credit.
    /// </summary>
    public enum SezioneConto
    {
        Dare,
        Avere
    }
}
