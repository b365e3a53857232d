// Lets the tests reach the archive readers and the chart's internals.
using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("VelvibexGaldaTiaMds.Tests")]
