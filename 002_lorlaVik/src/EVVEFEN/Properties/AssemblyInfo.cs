using System.Runtime.CompilerServices;

// The tests (tests/CsTests) call the plug-in's internal jobs.
[assembly: InternalsVisibleTo("CsTests")]
