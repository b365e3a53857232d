/*
 * Defines the two sampling modes; by default Synchronous is 0 and Asynchronous is 1.
 */
namespace Velvibex.GaldaTia.Mds
{
    enum SampleMode
    {
        Synchronous,
        Asynchronous,
    }
}
