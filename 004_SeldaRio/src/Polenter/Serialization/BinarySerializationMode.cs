namespace Polenter.Serialization
{
    /// <summary>
    ///  This is an optional mode that can be set in BinarySerialization.AdvancedSettings.Mode.
    /// </summary>
    public enum BinarySerializationMode
    {
        /// <summary>
        /// The resulting stream is small (but takes a little bit longer)
        /// </summary>
        SizeOptimized,

        /// <summary>
        /// Sacrifices size for better serialization performance (can be up to 30x faster, but take 30% more space).
        /// </summary>
        Burst
    }
}
