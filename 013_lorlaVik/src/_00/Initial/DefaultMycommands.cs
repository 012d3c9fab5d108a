/*
 * Declares an empty internal class with no members.
 */
namespace lorlaVik._00.Initial
{
    internal class DefaultMycommands
    {
    }
}
