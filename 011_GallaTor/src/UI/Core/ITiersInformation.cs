/*
 * Read-only identifier, full and short denomination, and commune of a tiers, all held as strings.
 */
namespace GallaTor.UI.Core
{
    public interface ITiersInformation
    {
        string IdentifiantTiers
        {
            get;
        }

        string DenominationTiers
        {
            get;
        }

        string DenominationCourteTiers
        {
            get;
        }

        string CommuneTiers
        {
            get;
        }
    }
}
