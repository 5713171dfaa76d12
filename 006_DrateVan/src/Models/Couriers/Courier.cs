/*
 * Enumerates couriers; Speedy is 1, so the default value 0 matches no member.
 */
namespace DrateVan.Models.Couriers
{
	using System.ComponentModel.DataAnnotations;
	using System.ComponentModel.DataAnnotations.Schema;

    public enum Courier
    {
        Speedy = 1
    }
}
