using SeldaRio.BatchXpert.DataBase.RDLC;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Utils;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// This type defines the various statuses of a Recipe
    /// </summary>
    [ComVisible(true)]
    public enum EnumRecipeStatus
    {
        /// <summary>
        /// COM clients see these values as numbers, so keep existing values unchanged when adding
        /// states.
        /// </summary>
        Template = -100,
        OutOfUse = -10,
        Inactive = -9,
        Editing = -2,
        WaitingForApproval = -1,
        /// <summary>
        /// Released states are positive; every state before release is negative.
        /// </summary>
        ReleasedForProduction = 1,
        ReleasedForTesting = 2,
        ReleasedForApproval = 3
    }
}
