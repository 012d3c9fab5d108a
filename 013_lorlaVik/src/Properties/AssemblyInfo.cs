using System.Runtime.CompilerServices;

// The tests (tests/CsTests) call the library's internal jobs.
[assembly: InternalsVisibleTo("CsTests")]
