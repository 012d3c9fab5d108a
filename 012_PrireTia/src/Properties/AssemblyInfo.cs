using System.Runtime.CompilerServices;

// The tests call the recognisers and readers, which are internal.
[assembly: InternalsVisibleTo("CsTests")]
