/*
 * Defines three storage modes, each stored as a single byte with values 0 to 2.
 */
namespace Velvibex.GaldaTia.Mds
{
    enum StorageMode : byte
    {
        RingBuffer,
        SplitArchive,
        SqlArchive,
    }
}
