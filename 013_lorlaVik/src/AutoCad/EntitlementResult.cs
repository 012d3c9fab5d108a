/*
 * Holds the outcome of an entitlement check for a user and app: a validity flag plus a message.
 */
using System.Security.Policy;

namespace lorlaVik.AutoCad;
public class EntitlementResult
{
    public string UserId { get; set; }
    public string AppId { get; set; }
    public bool IsValid { get; set; }
    public string Message { get; set; }
}
