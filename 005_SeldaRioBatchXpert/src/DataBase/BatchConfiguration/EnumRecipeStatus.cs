namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    using System.Runtime.InteropServices;

    /// <summary>
    ///   <para>Enumeration values possible for a recipe status.</para>
    /// </summary>
    [ComVisible(true)]
    public enum EnumRecipeStatus
    {
        /// <summary>
        ///   <para>Template</para>
        /// </summary>
        Template = -100,

        /// <summary>
        ///   <para>Out of Use.</para>
        /// </summary>
        OutOfUse = -10,
        /// <summary>
        ///   <para>Inactive</para>
        /// </summary>
        Inactive = -9,
        /// <summary>
        ///   <para>Editing</para>
        /// </summary>
        Editing = -2,

        /// <summary>
        ///   <para>Waiting For Approval</para>
        /// </summary>
        WaitingForApproval = -1,

        /// <summary>
        ///   <para>Released For Production</para>
        /// </summary>
        ReleasedForProduction = 1,

        /// <summary>
        ///   <para>Released For Testing</para>
        /// </summary>
        ReleasedForTesting = 2,

        /// <summary>
        ///   <para>Released For Approval</para>
        /// </summary>
        ReleasedForApproval = 3,
    };
}
