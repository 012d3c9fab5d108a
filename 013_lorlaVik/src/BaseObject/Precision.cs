/*
 * Holds a count of 3 and the format string "0.000"; the two fields are set independently.
 */
namespace lorlaVik.BaseObject
{
    public class Precision
    {
        public int n = 3;
        public string Number000 = "0.000";
    }
}
