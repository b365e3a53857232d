namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>Icon size of the suite's tree and list views.</summary>
    public enum IconSizeType
    {
        Small,
        Medium,
        Large
    }
}
