/*
 * Parser lifecycle states, fixed 0 to 3; Initialized is the default.
 */
namespace Pelvera.DocKIT.Core.Utilities
{
    public enum ParserState
    {
        Initialized = 0,
        Open = 1,
        EndOfFile = 2,
        Faulted = 3
    }
}
