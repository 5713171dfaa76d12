/*
 * Treats two store layout configurations as equal when their names match, so hash sets and
 * Distinct keep only one configuration per name.
 */
using DrateVan.Models.Layout;
using System.Collections.Generic;

namespace DrateVan.Infrastructure.Services
{
    public class StoreLayoutConfigurationComparer : IEqualityComparer<StoreLayoutConfiguration>
    {
        public bool Equals(StoreLayoutConfiguration first, StoreLayoutConfiguration second)
        {
            // The name match is case-sensitive and ordinal, and GetHashCode hashes the same Name,
            // so equal configurations always share a hash.
            return first.Name.Equals(second.Name);
        }

        public int GetHashCode(StoreLayoutConfiguration obj)
        {
            return obj.Name.GetHashCode();
        }
    }
}
