namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// The state of a material (M_MATERIAL.M_STATUS_NO).
    /// </summary>
    public enum EnumMaterialStatus
    {
        Released = 0,
        Locked = 1,
        Expired = 2
    }
}
