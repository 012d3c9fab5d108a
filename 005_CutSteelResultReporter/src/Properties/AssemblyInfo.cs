using System.Runtime.CompilerServices;

// The tests run the window's jobs through the same internal methods its handlers call.
[assembly: InternalsVisibleTo("CsTests")]
