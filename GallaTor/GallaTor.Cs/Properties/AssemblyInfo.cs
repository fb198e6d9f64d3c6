using System.Runtime.CompilerServices;

// CBAes is internal: the C# tests check its round trip.
[assembly: InternalsVisibleTo("Lordaren.Tests.Cs")]
