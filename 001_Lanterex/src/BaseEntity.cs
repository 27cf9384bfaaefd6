/*
 * Common base for entities: an identity key generated by the database plus an unsigned concurrency
 * token.
 */
using System.ComponentModel.DataAnnotations.Schema;

namespace Lanterex
{
    public class BaseEntity : IEntity
    {
        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Id { get; set; }

        public uint ConcurrencyToken { get; set; }
    }
}
