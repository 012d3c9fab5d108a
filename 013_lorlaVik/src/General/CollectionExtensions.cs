/*
 * Declares an empty internal class with no members.
 */
namespace lorlaVik.General
{
    internal class CollectionExtensions
    {
    }
}
