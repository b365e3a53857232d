// Lets the tests write archives directly.
using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("VelvibexGaldaTiaMds.Tests")]
