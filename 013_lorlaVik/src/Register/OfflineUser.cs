/*
 * Subclass of RegisterUser that stores a text string and sets the inherited Expired date.
 */
using System;

namespace lorlaVik.Register
{
    public class OfflineUser: RegisterUser
    {
        public string Information = "";

        public OfflineUser(string str, DateTime date)
        {
            Information = str;
            Expired = date;
        }
    }
}
